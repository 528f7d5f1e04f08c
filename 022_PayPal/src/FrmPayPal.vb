' Runs a tray-resident poller. On each timer tick it opens the two database connections, checks
' settings and the access token, reads pending rows from the PayPalList table and carries each one
' out against the payment service's REST endpoints, then closes the connections and reschedules
' itself. Invoice jobs create an invoice and pay it against a tab, refund jobs refund a sale, and
' close jobs mark the configured location closed and close the form. When no jobs are pending, the
' tick instead mirrors the location's open tabs into the PayPalCustomer table. SendRequest and
' SendRequestLocations report failure by returning "***ERROR***|" plus a message, which callers
' test for and split on "|". BinAmArbeiten and JetztBeenden make a close request that arrives
' mid-tick wait until the tick has finished.
Imports Newtonsoft.Json
Imports System.IO
Imports System.Text
Imports System.Web.Script.Serialization
Imports System.Net
Public Class FrmPayPal
    ''' <summary>
    ''' Set by FormClosing when a close arrives during a tick; the next tick that sees it clears
    ''' BinAmArbeiten and closes the form again, and this time the close is not cancelled.
    ''' </summary>
    Private JetztBeenden As Boolean = False
    ''' <summary>
    ''' True from the start of a tick's real work until that work ends or bails out; while it is
    ''' True, FormClosing cancels the close and defers it through JetztBeenden.
    ''' </summary>
    Private BinAmArbeiten As Boolean = False
    ''' <summary>
    ''' Poll interval in milliseconds, applied to Timer1 at the end of each tick: reset to 500 after
    ''' jobs were processed, otherwise raised by 100 per tick up to 2000, or up to 1000 when the
    ''' database cannot be opened.
    ''' </summary>
    Private mInterval As Integer = 500
    ''' <summary>
    ''' Created empty again on every tick before GetJobs fills it, so a job is never kept in memory
    ''' from one tick to the next.
    ''' </summary>
    Private mJobs As List(Of Job)
    ''' <summary>
    ''' Controls whether progress text is written to lblAktion; hiding the window with Button7
    ''' leaves it True.
    ''' </summary>
    Private mFensterOffen As Boolean = True
    Private ContextMenu1 As New System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Tray icons: IconError after a failed check or request, IconAktion after start-up and while
    ''' refreshing the token or processing jobs, IconOK once a tick completes.
    ''' </summary>
    Private IconError As System.Drawing.Icon
    Private IconOK As System.Drawing.Icon
    Private IconAktion As System.Drawing.Icon
    Private iGenerate As New clsGenerate
    ''' <summary>
    ''' Stays True, and the reachability check repeats on every pass, until a pass reaches the call
    ''' that announces the location as open.
    ''' </summary>
    Private iErststart As Boolean = True

    ''' <summary>
    ''' Initialisierung must succeed before Config is created and anything else is set up; on
    ''' failure the form closes at once.
    ''' </summary>
    Private Sub FrmPayPal_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        timer1.Enabled = False
        If Initialisierung() Then
            Config = New clsConfig
            Dim mMenu As MenuItem
            ' Item order matters: ContextMenuClick treats index 0 as show window and any other
            ' index as exit.
            mMenu = New MenuItem
            mMenu.Text = Mu.TransText("Fenster anzeigen")
            AddHandler mMenu.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(mMenu)
            mMenu = New MenuItem
            mMenu.Text = Mu.TransText("PayPal beenden")
            AddHandler mMenu.Click, AddressOf ContextMenuClick
            ContextMenu1.MenuItems.Add(mMenu)

            ' The icons are read from resources embedded in the assembly, located through the
            ' form's type and the file name.
            IconError = New System.Drawing.Icon(GetType(FrmPayPal), "PP_ERROR.ico")
            IconOK = New System.Drawing.Icon(GetType(FrmPayPal), "PP_OK.ico")
            IconAktion = New System.Drawing.Icon(GetType(FrmPayPal), "PP_Aktion.ico")

            NotifyIcon1.Icon = Me.Icon
            NotifyIcon1.Text = Mu.TransText("PayPal überwachen")
            NotifyIcon1.ContextMenu = ContextMenu1
            NotifyIcon1.Visible = True

            Mu.TrasWindow(Me)

            ' Connections are closed after setup because each tick opens and closes them itself.
            PayPal.pp.ConDB.CloseConnection()
            PayPal.pp.ConSys.CloseConnection()

            ' Timer1 was disabled at the start so that no tick can run before Config and the icons
            ' exist.
            Timer1.Interval = mInterval
            Timer1.Enabled = True
            NotifyIcon1.Icon = IconAktion
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' A close during a tick is refused and remembered, and Timer1_Tick closes the form later;
    ''' otherwise the timer stops and both connections are closed, each only if it exists.
    ''' </summary>
    Private Sub FrmPBPrinter_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If BinAmArbeiten = True Then
            JetztBeenden = True
            e.Cancel = True
        Else
            Timer1.Enabled = False
            If Not IsNothing(PayPal.pp) Then
                If Not IsNothing(PayPal.pp.ConDB) Then
                    PayPal.pp.ConDB.CloseConnection()
                End If
                If Not IsNothing(PayPal.pp.ConSys) Then
                    PayPal.pp.ConSys.CloseConnection()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each tick runs one pass: guards, opening the connections, checks of reachability and Config,
    ''' token renewal, then either the pending jobs or the tab sync, and finally the interval
    ''' update. Every early exit that stops the timer also shows BtnAngehalten so polling can be
    ''' resumed.
    ''' </summary>
    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' Static, so it keeps its value between ticks; it stops a tick that starts while another
        ' is still running (for example during message pumping) from doing any work.
        Static iGehtLos As Boolean

        lblAktion.Text = ""
        Label2.Text = ""

        ' A close deferred by FormClosing is carried out here; BinAmArbeiten must be False first
        ' or FormClosing would cancel again.
        If JetztBeenden = True Then
            BinAmArbeiten = False
            Me.Close()
            Exit Sub
        End If

        If iGehtLos = True Then
            Exit Sub
        End If

        ' While DBStop.dat exists in pp.Path, processing pauses: the tick returns with Timer1
        ' still enabled, so work resumes by itself once the file is removed.
        If IO.File.Exists(pp.Path & "DBStop.dat") = True Then
            Exit Sub
        End If

        iGehtLos = True
        BinAmArbeiten = True
        Dim OpenClose As Boolean = True
        Dim FoundJob As Boolean = False
        ' The timer is stopped for the whole pass and re-enabled only when the pass ends normally
        ' or after a database open failure.
        Timer1.Enabled = False
        FoundJob = True

        Dim Exitcode As Boolean = True

        Dim mExitcode As String = ""

        ' Both connections must open before anything else; if either open throws, the pass is
        ' abandoned and retried on the next tick.
        Try
            pp.ConDB.OpenConnection()
            pp.ConSys.OpenConnection()
        Catch
            pp.ErrorBehandelt = True
            If mFensterOffen = True Then
                lblAktion.Text = Mu.TransText("Kein Zugriff auf die Datenbank")
                lblAktion.Refresh()
            End If
            ' OpenClose is still True at this point, so each failed open adds 100 ms: 500, 600 and
            ' so on, capped at 1000.
            If OpenClose = True Then
                mInterval = mInterval + 100
                If mInterval > 1000 Then
                    mInterval = 1000
                End If
            Else
                mInterval = 500
            End If
            Timer1.Interval = mInterval
            Timer1.Enabled = True
            iGehtLos = False
            BinAmArbeiten = False
            Exit Sub
        End Try

        ' Reachability of a fixed host is checked only until the first pass completes; if it
        ' fails, the timer stays off until BtnAngehalten is clicked.
        If iErststart = True Then
            If Fl.CheckURL("zenlazo.com") = False Then
                'Internet gesperrt
                Label2.Text = Mu.TransText("Keine Internetverbindung möglich")
                NotifyIcon1.Icon = IconError
                Timer1.Enabled = False
                BtnAngehalten.Visible = True
                iGehtLos = False
                BinAmArbeiten = False
                pp.ConDB.CloseConnection()
                pp.ConSys.CloseConnection()
                Exit Sub
            End If
        End If

        'Prüfe Access Token

        If Config.RequestToken = "" Then
            Label2.Text = Mu.TransText("PayPal-Account wurde nicht verbunden")
            NotifyIcon1.Icon = IconError
            Timer1.Enabled = False
            BtnAngehalten.Visible = True
            iGehtLos = False
            BinAmArbeiten = False
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()
            Exit Sub
        End If

        ' Like the token check above, a missing location or e-mail address stops polling until
        ' BtnAngehalten is clicked, and the connections are closed because the pass ends here.
        If Config.LocationID = "" Then
            Label2.Text = Mu.TransText("Es wurde kein Standort hinterlegt")
            NotifyIcon1.Icon = IconError
            Timer1.Enabled = False
            BtnAngehalten.Visible = True
            iGehtLos = False
            BinAmArbeiten = False
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()

            Exit Sub
        End If

        If Config.MerchantMail = "" Then
            Label2.Text = Mu.TransText("Es wurde keine eMail-Adresse hinterlegt")
            NotifyIcon1.Icon = IconError
            Timer1.Enabled = False
            BtnAngehalten.Visible = True
            iGehtLos = False
            BinAmArbeiten = False
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()

            Exit Sub
        End If

        If mFensterOffen = True Then
            lblAktion.Text = Mu.TransText("Prüfe neue Jobs")
            lblAktion.Refresh()
        End If

        Dim SendeJson As Byte()
        Dim Response As String

        Dim mJson As clsCreateJson
        Dim mPay As String

        ' Adding 30 minutes to both sides cancels out, so this is true once Now has passed
        ' AccessTokenDate. RefreshToken sets that date to the refresh time plus expires_in
        ' seconds, so expires_in 28800 makes the next renewal due 8 hours later.
        If Now.AddMinutes(30) > Config.AccessTokenDate.AddMinutes(30) Then
            NotifyIcon1.Icon = IconAktion
            If mFensterOffen = True Then
                lblAktion.Text = Mu.TransText("Ermittlung Refresh-Token")
                lblAktion.Refresh()
            End If
            RefreshToken()
            NotifyIcon1.Icon = IconOK
        End If

        ' The location is announced as open once per run; that call also marks pending close jobs
        ' as done, so an old close job cannot end the program on its first pass.
        If iErststart = True Then
            SendeLocationOpenClosed("open")
            iErststart = False
        End If

        mJobs = New List(Of Job)

        ' Jobs are processed only when any are pending; otherwise the pass syncs tabs instead, so
        ' tabs are not refreshed while a backlog exists.
        If GetJobs() = True Then
            NotifyIcon1.Icon = IconAktion
            ' OpenClose False makes the interval drop back to 500 at the end of the pass.
            OpenClose = False
            If mFensterOffen = True Then
                lblAktion.Text = Mu.TransText("Verarbeite Job")
                lblAktion.Refresh()
            End If

            For Each Auftrag In mJobs

                Response = ""
                ' Job types: 1 invoices and pays a tab, 2 refunds, 3 sets the location closed, 4
                ' sends nothing; any other type leaves Response empty.
                Select Case Auftrag.Typ
                    Case 1
                        Response = SendInvoice(Auftrag.KontoNr, Auftrag.TabID)
                    Case 2
                        Response = SendRefund(Auftrag.TabID)
                    Case 3
                        SendeLocationOpenClosed("closed")
                End Select

                ' Outcome trace: a type 1 or 2 result without the error marker is stored as done
                ' with that text. Type 3 leaves Response empty but still counts as done. Type 4
                ' reaches the ElseIf and is stored with "OK". An error result, or an empty one
                ' from an unknown type, is stored as an error. VB's Or and And evaluate both
                ' sides, and IndexOf on an empty string returns -1.
                If (Response <> "" Or Auftrag.Typ = 3) And Response.IndexOf("***ERROR***") = -1 Then
                    SetzeAufErledigt(Auftrag.ID, Response)
                ElseIf Auftrag.Typ = 4 Then
                    SetzeAufErledigt(Auftrag.ID, "OK")
                Else
                    SetzeAufError(Auftrag.ID, Response)
                End If

                ' A close job closes the form right after it is marked done; later jobs in the
                ' same list stay pending. BinAmArbeiten is cleared first so that FormClosing lets
                ' the close through.
                If Auftrag.Typ = 3 Then
                    pp.ConDB.CloseConnection()
                    pp.ConSys.CloseConnection()
                    BinAmArbeiten = False
                    Me.Close()
                    Exit Sub
                End If
            Next

        Else
            GetAllTabs(Config.LocationID)
        End If

        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()

        ' After an idle pass the interval grows by 100 ms up to 2000, so 15 idle passes take it
        ' from 500 to 2000; any pass with jobs resets it to 500.
        If OpenClose = True Then
            mInterval = mInterval + 100
            If mInterval > 2000 Then
                mInterval = 2000
            End If
        Else
            mInterval = 500
        End If
        Timer1.Interval = mInterval
        Timer1.Enabled = True
        iGehtLos = False
        BinAmArbeiten = False
        If mFensterOffen = True Then
            lblAktion.Text = Mu.TransText("Warte auf Job")
            lblAktion.Refresh()
        End If
        NotifyIcon1.Icon = IconOK

        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Adds to mJobs every row that is not done, not in error and has OK set, and returns whether
    ''' the list is non-empty; the caller must create mJobs first.
    ''' </summary>
    Private Function GetJobs() As Boolean
        Dim SQL As String = ""
        ' The {!} placeholders are filled in order from the array: Erledigt False, Error False, OK
        ' True.
        SQL = "SELECT ID,KontoNr,TabID,Typ FROM PayPalList WHERE Erledigt={!} AND Error={!} AND OK={!};"
        SQL = pp.ConDB.ImplantSQL(SQL, {False, False, True})
        Dim Reader As OleDb.OleDbDataReader
        Reader = pp.ConDB.ReaderRead(SQL)
        Dim mJob As Job
        While Reader.Read
            mJob = New Job
            mJob.ID = pp.ConDB.GetInt(0, Reader)
            mJob.KontoNr = pp.ConDB.GetInt(1, Reader)
            mJob.TabID = pp.ConDB.GetString(2, Reader)
            mJob.Typ = pp.ConDB.GetInt(3, Reader)
            mJobs.Add(mJob)
        End While
        pp.ConDB.ReaderClos(Reader)
        If mJobs.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Index 0 restores and shows the window and turns progress text back on. The other item closes
    ''' only when Mel.Message(223) returns 1; ConSys is opened for that call and closed again on any
    ''' other answer, while on 1 closing it is left to FormClosing.
    ''' </summary>
    Protected Sub ContextMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MenuItem As MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        If MenuItem.Index = 0 Then
            mFensterOffen = True
            Me.WindowState = FormWindowState.Normal
            Me.Show()
        Else
            pp.ConSys.OpenConnection()
            If Mel.Message(223) = 1 Then
                mFensterOffen = False
                Me.Close()
            Else
                pp.ConSys.CloseConnection()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Marks a job done with the current time and the raw response, and clears its error flag;
    ''' unlike SetzeAufError, the response is stored without truncation.
    ''' </summary>
    Private Sub SetzeAufErledigt(ID As Integer, Response As String)
        Dim SQL As String = ""
        SQL = "UPDATE PayPalList SET Error={!}, Erledigt={!}, ErledigtDate={§},Response={$} " &
            "WHERE ID = {#};"
        SQL = pp.ConDB.ImplantSQL(SQL, False, True, Now, Response, ID)
        pp.ConDB.ExecuteNQ(SQL)
        If mFensterOffen = True Then
            lblAktion.Text = Mu.TransText("Auftrag erledigt") & " " & ID
            lblAktion.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Sets only the error flag and the response text; Erledigt stays False, and because GetJobs
    ''' requires Error False, the row is no longer picked up.
    ''' </summary>
    Private Sub SetzeAufError(ID As Integer, Response As String)
        ' At most 255 characters are kept, so a 400-character error body is stored as its first
        ' 255.
        If Response.Length > 255 Then
            Response = Response.Substring(0, 255)
        End If
        Dim SQL As String = ""
        SQL = "UPDATE PayPalList SET Error={!},Response={$}  WHERE ID={#};"
        SQL = pp.ConDB.ImplantSQL(SQL, True, Response, ID)
        pp.ConDB.ExecuteNQ(SQL)
        If mFensterOffen = True Then
            lblAktion.Text = "ERROR Auftrag  " & ID
            lblAktion.Refresh()
        End If
    End Sub

#Region "GetTabs"

    ''' <summary>
    ''' Reads the open tabs of the location whose ID is passed (the caller passes Config.LocationID)
    ''' and mirrors them into PayPalCustomer. Unknown tabs are inserted, stored ones are left as
    ''' they are, and stored IDs no longer returned are deleted. On an error result it only shows
    ''' the message and sets the error icon.
    ''' </summary>
    Private Sub GetAllTabs(ByVal MerchantID As String)
        'https://www.paypal.com/webapps/hereapi/merchant/v1/locations/merchant-id/tabs

        Dim CustomerList As List(Of Customer)
        Dim uri As Uri
        If Config.Live = True Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations/" & MerchantID & "/tabs")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations/" & MerchantID & "/tabs")
        End If
        Dim mGenerate As New clsGenerate
        Dim Result As String
        Result = mGenerate.SendRequestTabs(uri, "application/json", "GET")

        ' The message after the marker is shown only when the text splits into exactly two parts,
        ' so a message that itself contains "|" is not shown.
        If Result.IndexOf("***ERROR***") > -1 Then
            Dim sResult As String()
            sResult = Result.Split("|")
            If sResult.Length = 2 Then
                Label2.Text = sResult(1)
            End If
            NotifyIcon1.Icon = IconError
            Exit Sub
        End If

        Dim Serializer As New JavaScriptSerializer
        Dim o As Dictionary(Of String, Object) = Serializer.Deserialize(Of Dictionary(Of String, Object))(Result)

        CustomerList = New List(Of Customer)
        ' Keys are compared in upper case, so "tabs" and "TABS" both match; each element of the
        ' array becomes one Customer, and unknown keys are ignored.
        For Each item As KeyValuePair(Of String, Object) In o
            If item.Key.ToUpper = "TABS" Then
                Dim ar As ArrayList = item.Value
                For Each itm As Dictionary(Of String, Object) In ar
                    Dim mCustomer As New Customer
                    For Each itms As KeyValuePair(Of String, Object) In itm
                        With mCustomer
                            Select Case itms.Key.ToUpper
                                Case "ID"
                                    .ID = itms.Value.ToString
                                Case "STATUS"
                                    .Status = itms.Value.ToString
                                Case "CUSTOMERID"
                                    .CustomerID = itms.Value.ToString
                                ' A value that IsDate rejects leaves the date property at its
                                ' default.
                                Case "UPDATEDATE"
                                    If IsDate(itms.Value) = True Then
                                        .UpdateDate = CDate(itms.Value)
                                    End If
                                Case "PHOTOURL"
                                    .PhotoUrl = itms.Value.ToString
                                    ' The photo is downloaded again for every tab on every idle
                                    ' pass, even when the customer already exists and is not
                                    ' inserted.
                                    .PhotoMemo = DownloadPicture(.PhotoUrl)
                                Case "EXPIRATIONDATE"
                                    If IsDate(itms.Value) = True Then
                                        .ExpirationDate = CDate(itms.Value)
                                    End If
                                Case "CREATEDATE"
                                    If IsDate(itms.Value) = True Then
                                        .CreateDate = CDate(itms.Value)
                                    End If
                                Case "CUSTOMERNAME"
                                    .CustomerName = itms.Value.ToString
                            End Select
                        End With
                    Next
                    CustomerList.Add(mCustomer)
                Next
            End If
        Next

        ' Only new customers are inserted; fields of customers already stored are not updated from
        ' the response.
        For Each OneCustomer In CustomerList
            If Not OneCustomer.Exists Then
                OneCustomer.Insert()
            End If
        Next

        ' When the response holds no tabs, or no "tabs" key at all, the list is empty and every
        ' stored customer is deleted.
        LoescheAlleNichtVorhandenCustomer(CustomerList)

    End Sub

    ''' <summary>
    ''' Downloads the data at Link and returns the string Fl.ByteArrayToString makes of it; a
    ''' WebException yields an empty string, and other exceptions reach the caller.
    ''' </summary>
    Private Function DownloadPicture(ByVal Link As String) As String
        Dim file As Byte() = Nothing
        Dim Picturedata As String = ""

        Dim fileName As String = Path.GetFileName(Link)
        Dim pathRoot As String = Path.GetPathRoot(Link)
        Dim client As New WebClient()
        Try
            Picturedata = Fl.ByteArrayToString(client.DownloadData(Link))
        Catch ex As WebException
            Picturedata = ""
        End Try

        Return Picturedata
    End Function

    ''' <summary>
    ''' Loads every ID from PayPalCustomer, then deletes each one that matches no Customer ID in the
    ''' list; the match is an exact string comparison, and the list itself is not changed.
    ''' </summary>
    Private Sub LoescheAlleNichtVorhandenCustomer(ByRef Customerlist As List(Of Customer))
        Dim SQL As String = ""
        Dim Liste As New List(Of String)
        SQL = "SELECT ID FROM PayPalCustomer;"
        SQL = pp.ConDB.ImplantSQL(SQL, False, False, True)
        Dim Reader As OleDb.OleDbDataReader
        Reader = pp.ConDB.ReaderRead(SQL)
        While Reader.Read
            Liste.Add(pp.ConDB.GetString(0, Reader))
        End While
        pp.ConDB.ReaderClos(Reader)

        Dim Gefunden As Boolean
        For Each itm As String In Liste
            Gefunden = False
            For Each Kunde As Customer In Customerlist
                If Kunde.ID = itm Then
                    Gefunden = True
                    Exit For
                End If
            Next
            If Gefunden = False Then
                SQL = pp.ConDB.ImplantSQL("DELETE FROM PayPalCustomer WHERE ID={$};", itm)
                pp.ConDB.ExecuteNQ(SQL)
            End If
        Next

    End Sub

#End Region


#Region "SendInvoice"

    ''' <summary>
    ''' Performs an invoice job in two requests: it creates an invoice from the account's data, then
    ''' pays that invoice against the tab. On success it returns "TransactionNumber|InvoiceId", for
    ''' example "T1|I9"; otherwise it returns the marked error text of whichever request failed,
    ''' which Timer1_Tick stores as an error.
    ''' </summary>
    Private Function SendInvoice(ByVal KontoNR As Integer, ByVal TabID As String) As String
        Dim SendeJson As Byte()
        Dim Response As String

        Dim mPay As String
        Dim uri As Uri
        Dim InvoiceID As String

        Dim mJson As New clsCreateJson

        ' UTF-8 keeps umlauts in item names and in the address as they are.
        SendeJson = Encoding.UTF8.GetBytes(mJson.CreateJsonInvoice(KontoNR))


        If Config.Live = True Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/invoices")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/invoices")
        End If

        Response = SendRequest(uri, SendeJson, "application/json", "POST")

        If Response.IndexOf("***ERROR***") > -1 Then
            Dim sResult As String()
            sResult = Response.Split("|")
            If sResult.Length = 2 Then
                Label2.Text = sResult(1)
            End If
            NotifyIcon1.Icon = IconError
            Return Response
        End If

        ' Walks the tokens as name/value pairs: a token with a value is remembered as a name, the
        ' next token with a value is taken as its value, and tokens without a value (object and
        ' array starts and ends) reset the pair.
        Dim json As New Newtonsoft.Json.JsonTextReader(New IO.StringReader(Response))
        Dim Name As String = ""
        InvoiceID = ""
        While json.Read()
            If IsNothing(json.Value) = False Then
                If Name = "" Then
                    Name = json.Value.ToString()
                Else
                    Select Case Name
                        Case "invoiceID"
                            InvoiceID = json.Value.ToString
                    End Select
                    Name = ""
                End If
            Else
                Name = ""
            End If
        End While

        ' If no invoiceID was found, the pay request is still sent, with an empty invoice ID.
        mPay = JSONPay(InvoiceID, TabID)
        ' The pay body is encoded as ASCII, unlike the UTF-8 invoice body.
        SendeJson = Encoding.ASCII.GetBytes(mPay)

        If Config.Live = True Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/pay")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/pay")
        End If

        Response = SendRequest(uri, SendeJson, "application/json", "POST")

        If Response.IndexOf("***ERROR***") > -1 Then
            Dim sResult As String()
            sResult = Response.Split("|")
            If sResult.Length = 2 Then
                Label2.Text = sResult(1)
            End If
            NotifyIcon1.Icon = IconError
            Return Response
        End If

        Dim Serializer As New JavaScriptSerializer
        Dim o As Dictionary(Of String, Object) = Serializer.Deserialize(Of Dictionary(Of String, Object))(Response)

        Dim TransaktionsNr As String = ""
        Dim InvoiceNr As String = ""

        ' Only the top-level keys of the pay response are read, compared in upper case; a missing
        ' key leaves its half of the result empty, down to just "|".
        For Each item As KeyValuePair(Of String, Object) In o
            Select Case item.Key.ToUpper
                Case "TRANSACTIONNUMBER"
                    TransaktionsNr = item.Value.ToString
                Case "INVOICEID"
                    InvoiceNr = item.Value.ToString
            End Select
        Next
        ' This text is stored as the job's response; SendRefund takes the part before "|" as the
        ' sale ID.
        Response = TransaktionsNr & "|" & InvoiceNr

        Return Response
    End Function

#End Region

    ''' <summary>
    ''' Builds the pay request body with three properties: paymentType "tab", invoiceId and tabId.
    ''' </summary>
    Public Function JSONPay(ByVal InvoiceId As String, ByVal TabID As String) As String

        Dim sb As StringBuilder = New StringBuilder()
        Dim sw As StringWriter = New StringWriter(sb)

        Using writer As JsonWriter = New JsonTextWriter(sw)
            writer.WriteStartObject()

            writer.WritePropertyName("paymentType")
            writer.WriteValue("tab")

            writer.WritePropertyName("invoiceId")
            writer.WriteValue(InvoiceId)

            writer.WritePropertyName("tabId")
            writer.WriteValue(TabID)

            writer.WriteEndObject()
        End Using

        ' Disposing the writer also closes sw, but a closed StringWriter still returns its text
        ' from ToString.
        JSONPay = sw.ToString
    End Function

    ''' <summary>
    ''' Sends one authenticated request with a body and returns the response text. When a
    ''' WebException occurs, it returns "***ERROR***|" plus the server's error body or the exception
    ''' message. The access token is renewed first when its expiry time has passed, and exceptions
    ''' other than WebException reach the caller.
    ''' </summary>
    Private Function SendRequest(ByVal uri As Uri, ByVal jsonDataBytes As Byte(), ByVal contentType As String, ByVal method As String) As String

        Dim response As String = ""
        Try
            If Now.AddMinutes(30) > Config.AccessTokenDate.AddMinutes(30) Then RefreshToken()
            Dim httpWebRequest As WebRequest = WebRequest.Create(uri)
            httpWebRequest.ContentType = contentType
            httpWebRequest.Method = method
            httpWebRequest.Proxy = Nothing 'For Fiddler
            ' ContentLength must equal the number of bytes written below.
            httpWebRequest.ContentLength = jsonDataBytes.Length

            'Added code to fix the remove header issue  - Start
            Dim httpWebRequestType As Type = httpWebRequest.GetType()
            Dim any As System.Reflection.BindingFlags = System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance
            Dim method1 As System.Reflection.MethodInfo = httpWebRequestType.GetMethod("AddWithoutValidate", any)
            ' Config.AccessToken is read here, after the possible renewal above, so a freshly
            ' refreshed token is the one sent.
            CType(httpWebRequest.Headers, System.Collections.Specialized.NameValueCollection).Item("Authorization") = "Bearer " & Config.AccessToken
            'Added code to fix the remove header issue  - End

            Dim requestStream As Stream = httpWebRequest.GetRequestStream()
            ' The body must be written and the stream closed before GetResponse completes the
            ' request.
            requestStream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            requestStream.Close()

            Dim responseStream As Stream = httpWebRequest.GetResponse().GetResponseStream()
            Dim reader As StreamReader = New StreamReader(responseStream)
            response = reader.ReadToEnd()
            reader.Close()
            responseStream.Close()

        Catch e As WebException
            ' Only an explicit length of 0 falls back to the exception message; an unknown length
            ' (-1) still has its body read.
            If Not e.Response Is Nothing Then
                If e.Response.ContentLength <> 0 Then
                    Using errorResponse As Stream = e.Response.GetResponseStream()
                        Using reader As StreamReader = New StreamReader(errorResponse)
                            response = "***ERROR***|" & reader.ReadToEnd()
                        End Using
                    End Using
                Else
                    response = "***ERROR***|" & e.Message
                End If
            Else
                response = "***ERROR***|" & e.Message
            End If
        End Try
        Return response

    End Function

    ''' <summary>
    ''' Exchanges the stored refresh token for a new access token with a GET request that carries
    ''' the live or test app credentials in the query string. On success it stores the access token,
    ''' the returned refresh token and the expiry time, then saves Config. Every branch of the catch
    ''' leaves the method, so a failed refresh changes nothing and shows nothing.
    ''' </summary>
    Friend Sub RefreshToken()
        Dim uri As Uri
        If Config.Live = True Then
            uri = New Uri("https://www.paypal.com/webapps/auth/protocol/openidconnect/v1/tokenservice?client_id=" & Config.AppClientID & "&client_secret=" & Config.AppClientSecret & "&refresh_token=" & Config.RequestToken & "&grant_type=refresh_token&scope=openid")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/auth/protocol/openidconnect/v1/tokenservice?client_id=" & Config.TestAppClientID & "&client_secret=" & Config.TestAppClientSecret & "&refresh_token=" & Config.RequestToken & "&grant_type=refresh_token&scope=openid")
        End If

        Dim ResponseJson As String = ""
        Try
            Dim HSresponse As HttpWebResponse
            Dim httpWebRequest As HttpWebRequest = WebRequest.Create(uri)
            httpWebRequest.Method = "GET"
            httpWebRequest.Proxy = Nothing 'For Fiddler
            HSresponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            Dim receiveStream As System.IO.Stream = HSresponse.GetResponseStream()
            Dim sr As StreamReader = New StreamReader(receiveStream)
            Dim thePage As String = ""
            ' ReadToEnd consumes the whole body on the first iteration, after which Peek returns
            ' -1 and the loop ends.
            While sr.Peek >= 0
                thePage = sr.ReadToEnd()
            End While
            ResponseJson = thePage
            sr.Close()
            HSresponse.Close()
        Catch ex As WebException
            If Not ex.Response Is Nothing Then
                If ex.Response.ContentLength <> 0 Then
                    Using stream = ex.Response.GetResponseStream()
                        Using reader = New StreamReader(stream)
                            ResponseJson = "***ERROR***|" & reader.ReadToEnd()
                            Exit Sub
                        End Using
                    End Using
                Else
                    ResponseJson = "***ERROR***|" & ex.Message
                    Exit Sub
                End If
            Else
                ResponseJson = "***ERROR***|" & ex.Message
                Exit Sub
            End If
        End Try

        If ResponseJson.IndexOf("***ERROR***") > -1 Then
            Dim sResult As String()
            sResult = ResponseJson.Split("|")
            Mel.Message(sResult(1))
            Exit Sub
        End If

        Dim json As New Newtonsoft.Json.JsonTextReader(New IO.StringReader(ResponseJson))
        Dim Name As String = ""
        ' Same name/value walk as in SendInvoice, but here names are compared in upper case.
        While json.Read()
            If IsNothing(json.Value) = False Then
                If Name = "" Then
                    Name = json.Value.ToString()
                Else
                    Select Case Name.ToUpper
                        Case "ACCESS_TOKEN"
                            Config.AccessToken = json.Value.ToString
                        Case "REFRESH_TOKEN"
                            ' The returned refresh token replaces Config.RequestToken, which both
                            ' the next renewal and the token check in Timer1_Tick use.
                            Config.RequestToken = json.Value.ToString
                        Case "EXPIRES_IN"
                            Dim iDate As DateTime
                            iDate = Now
                            ' expires_in arrives as text and is converted to seconds, so a value
                            ' of 3600 makes AccessTokenDate one hour from now.
                            iDate = iDate.AddSeconds(json.Value.ToString)
                            Config.AccessTokenDate = iDate
                    End Select
                    Name = ""
                End If
            Else
                Name = ""
            End If
        End While

        ' Config is saved even when the response held none of the three keys.
        Config.Speichern()
    End Sub

    ''' <summary>
    ''' Refunds the sale whose ID is the part of TabID before the first "|" (for "T1|I9" that is
    ''' "T1"); with no "|", the whole TabID is used. The body carries only
    ''' is_non_platform_transaction, and SendRequest's result is returned as is, error marker
    ''' included.
    ''' </summary>
    Private Function SendRefund(ByVal TabID As String) As String
        Dim SendeJson As Byte()

        Dim mPay As String
        Dim sb As StringBuilder = New StringBuilder()
        Dim sw As StringWriter = New StringWriter(sb)
        Dim uri As Uri

        Using writer As JsonWriter = New JsonTextWriter(sw)
            writer.WriteStartObject()

            writer.WritePropertyName("is_non_platform_transaction")
            writer.WriteValue("yes")

            writer.WriteEndObject()
        End Using

        Dim TransID As String = ""
        Dim s As String() = TabID.Split("|")
        ' Split returns at least one element for any non-null TabID, including an empty one.
        If s.Length > 0 Then
            TransID = s(0)
        End If

        SendeJson = Encoding.ASCII.GetBytes(sw.ToString)

        If Config.Live = True Then
            ' Refunds go to the api host, not the webapps host used by the other requests.
            uri = New Uri("https://api.paypal.com/v1/payments/sale/" & TransID & "/refund/")
        Else
            uri = New Uri("https://api.sandbox.paypal.com/v1/payments/sale/" & TransID & "/refund/")
        End If

        SendRefund = SendRequest(uri, SendeJson, "application/json", "POST")

    End Function

    ''' <summary>
    ''' Runs the account authorization for the mode chosen by Config.Live and refuses when that mode
    ''' has no redirect URL. Polling is paused while FrmAuthentifizierung runs and resumes before
    ''' RefreshToken requests a token with the refresh token then in Config.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If Config.Live = True Then
            If Config.RedirectUrl = "" Then
                MessageBox.Show("Es wurden keine gültigen App-Einstellungen hinterlegt")
                Exit Sub
            End If
        Else
            If Config.TestRedirectUrl = "" Then
                MessageBox.Show("Es wurden keine gültigen App-Einstellungen hinterlegt")
                Exit Sub
            End If
        End If

        ' A failed database open re-enables polling and drops the request without a message.
        timer1.Enabled = False
        Try
            pp.ConDB.OpenConnection()
            pp.ConSys.OpenConnection()
        Catch
            pp.ErrorBehandelt = True
            Timer1.Enabled = True
            Exit Sub
        End Try

        Dim mAuthen As New FrmAuthentifizierung
        mAuthen.StarteAuthentifizierung()
        mAuthen.Dispose()

        Timer1.Enabled = True
        RefreshToken()

        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()

    End Sub

    ''' <summary>
    ''' Opens location setup only when redirect URLs exist for both modes, the connections open and
    ''' an account is connected; polling is paused meanwhile.
    ''' </summary>
    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        If Config.RedirectUrl = "" Or Config.TestRedirectUrl = "" Then
            MessageBox.Show("Es wurden keine gültigen App-Einstellungen hinterlegt")
            Exit Sub
        End If

        timer1.Enabled = False
        Try
            pp.ConDB.OpenConnection()
            pp.ConSys.OpenConnection()
        Catch
            pp.ErrorBehandelt = True
            Timer1.Enabled = True
            Exit Sub
        End Try

        ' Without a refresh token, Mel.Message(413) is called, the connections are closed and
        ' polling resumes.
        If Config.RequestToken = "" Then
            Mel.Message(413)
            pp.ConDB.CloseConnection()
            pp.ConSys.CloseConnection()
            Timer1.Enabled = True
            Exit Sub
        End If

        Dim mLocation As New FrmLocation
        mLocation.StarteLocation()

        Timer1.Enabled = True

        pp.ConDB.CloseConnection()
        pp.ConSys.CloseConnection()

    End Sub

    ''' <summary>
    ''' Closes only when Mel.Message(223) returns 1, disposing the tray icon first so that it
    ''' disappears from the notification area.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        pp.ConSys.OpenConnection()
        If Mel.Message(223) = 1 Then
            NotifyIcon1.Visible = True
            NotifyIcon1.Dispose()
            Me.Close()
        End If

        pp.ConSys.CloseConnection()

    End Sub

    ''' <summary>
    ''' Hides the window while polling continues; mFensterOffen is left unchanged, so the labels
    ''' keep being updated.
    ''' </summary>
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Me.Visible = False
    End Sub

    ''' <summary>
    ''' Resumes polling after a stop; mInterval is set to 500, but Timer1 keeps its previous
    ''' interval until the next pass reassigns it.
    ''' </summary>
    Private Sub BtnAngehalten_Click(sender As System.Object, e As System.EventArgs) Handles BtnAngehalten.Click
        BtnAngehalten.Visible = False
        mInterval = 500
        Timer1.Enabled = True
        NotifyIcon1.Icon = IconOK
        Label2.Text = ""
    End Sub

#Region "SendeLocationOpenClosed"

    ''' <summary>
    ''' Finds the configured location among the account's locations and posts its data with the
    ''' given availability, "open" or "closed". For "open" it also marks every type 3 job as done,
    ''' so pending close jobs cannot close the program right after start. A failed list request
    ''' returns before that update.
    ''' </summary>
    Friend Sub SendeLocationOpenClosed(ByVal OpenClosed As String)
        Dim LocationsL As New List(Of clsLocation)

        Dim uri As Uri
        If Config.Live = True Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations")
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations")
        End If
        Dim mGenerate As New clsGenerate
        Dim Result As String
        ' SendRequestLocations does not renew the token; the expiry check in Timer1_Tick runs
        ' before this call.
        Result = SendRequestLocations(uri, "application/json", "GET")

        If Result.IndexOf("***ERROR***") > -1 Then
            Dim sResult As String()
            sResult = Result.Split("|")
            Exit Sub
        End If

        Dim Serializer As New JavaScriptSerializer
        Dim o As Dictionary(Of String, Object) = Serializer.Deserialize(Of Dictionary(Of String, Object))(Result)

        ' A parse error ends the loop and shows the exception message. Locations added before the
        ' error are still searched below.
        Try
            For Each item As KeyValuePair(Of String, Object) In o
                If item.Key.ToUpper = "LOCATIONS" Then
                    Dim ar As ArrayList = item.Value
                    For Each itm As Dictionary(Of String, Object) In ar
                        Dim mLocation As New clsLocation
                        For Each itms As KeyValuePair(Of String, Object) In itm
                            Dim sAddress As String = ""
                            With mLocation
                                Select Case itms.Key.ToUpper
                                    ' The nested address object supplies street, city, country and
                                    ' postal code; other address keys are ignored.
                                    Case "ADDRESS"
                                        Dim ar1 As Dictionary(Of String, Object) = itms.Value
                                        For Each itm1 As KeyValuePair(Of String, Object) In ar1
                                            Select Case itm1.Key.ToUpper
                                                Case "LINE1"
                                                    mLocation.Strasse1 = itm1.Value.ToString
                                                Case "CITY"
                                                    mLocation.Ort = itm1.Value.ToString
                                                Case "COUNTRY"
                                                    mLocation.Land = itm1.Value.ToString
                                                Case "POSTALCODE"
                                                    mLocation.PLZ = itm1.Value.ToString
                                            End Select
                                        Next
                                    Case "NAME"
                                        .LocationName = itms.Value.ToString
                                    Case "ID"
                                        .ID = itms.Value.ToString
                                    Case "AVAILABILITY"
                                        .Available = itms.Value.ToString
                                    ' Any mobility value other than "mobile" is stored as 0, which
                                    ' JSONLocationOpenClosed writes back as "fixed".
                                    Case "MOBILITY"
                                        Dim s = itms.Value.ToString
                                        If s = "mobile" Then
                                            .Mobil = 1
                                        Else
                                            .Mobil = 0
                                        End If
                                    Case "LATITUDE"
                                        .Latitude = itms.Value.ToString
                                    Case "LONGITUDE"
                                        .Longitude = itms.Value.ToString
                                    Case "PHONENUMBER"
                                        .Telefon = itms.Value.ToString
                                    Case "DISPLAYMESSAGE"
                                        .Infotext = itms.Value.ToString
                                End Select
                            End With
                        Next
                        LocationsL.Add(mLocation)
                    Next
                End If
            Next
        Catch ex As Exception
            Mel.Message(ex.Message)
        End Try

        ' Only the first location whose ID equals Config.LocationID is posted; if none matches,
        ' nothing is sent.
        For Each Location As clsLocation In LocationsL
            If Location.ID = Config.LocationID Then
                SendeLocationOpenClosed(Location, OpenClosed)
                Exit For
            End If
        Next

        ' All type 3 rows get Error False, Erledigt True and the current time, whether they were
        ' pending or not.
        If OpenClosed = "open" Then
            Dim SQL As String
            SQL = "UPDATE PayPalList SET Error={!}, Erledigt={!}, ErledigtDate={§} WHERE TYP = {#};"
            SQL = pp.ConDB.ImplantSQL(SQL, False, True, Now, 3)
            pp.ConDB.ExecuteNQ(SQL)
        End If

    End Sub

    ''' <summary>
    ''' Posts the full location record with the new availability to that location's URL. A
    ''' successful response is ignored, and on error the text after the marker is passed to
    ''' Mel.Message.
    ''' </summary>
    Friend Sub SendeLocationOpenClosed(ByVal Location As clsLocation, ByVal OpenClosed As String)
        Dim SendeJson As Byte()
        Dim mJson As String

        Dim Response As String

        mJson = JSONLocationOpenClosed(Location, OpenClosed)
        ' UTF-8 keeps non-ASCII characters in names and addresses.
        SendeJson = Encoding.UTF8.GetBytes(mJson)

        Dim uri As Uri
        If Config.Live = True Then
            uri = New Uri("https://www.paypal.com/webapps/hereapi/merchant/v1/locations/" & Location.ID)
        Else
            uri = New Uri("https://www.sandbox.paypal.com/webapps/hereapi/merchant/v1/locations/" & Location.ID)
        End If

        Response = SendRequest(uri, SendeJson, "application/json", "POST")

        If Response.IndexOf("***ERROR***") > -1 Then
            Dim sResult As String()
            sResult = Response.Split("|")
            Mel.Message(sResult(1))
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Works like SendRequest but sends no body and does not check the token expiry; it returns the
    ''' response text or the marked error text.
    ''' </summary>
    Friend Function SendRequestLocations(ByVal uri As Uri, ByVal contentType As String, ByVal method As String) As String
        Dim response As String = ""
        Try
            Dim httpWebRequest As WebRequest = WebRequest.Create(uri)
            httpWebRequest.ContentType = contentType
            httpWebRequest.Method = method
            httpWebRequest.Proxy = Nothing 'For Fiddler

            'Added code to fix the remove header issue  - Start
            Dim httpWebRequestType As Type = httpWebRequest.GetType()
            Dim any As System.Reflection.BindingFlags = System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance
            Dim method1 As System.Reflection.MethodInfo = httpWebRequestType.GetMethod("AddWithoutValidate", any)
            CType(httpWebRequest.Headers, System.Collections.Specialized.NameValueCollection).Item("Authorization") = "Bearer " & Config.AccessToken
            'Added code to fix the remove header issue  - End

            Dim responseStream As Stream = httpWebRequest.GetResponse().GetResponseStream()
            Dim reader As StreamReader = New StreamReader(responseStream)
            response = reader.ReadToEnd()
            reader.Close()
            responseStream.Close()

        Catch e As WebException
            If Not e.Response Is Nothing Then
                If e.Response.ContentLength <> 0 Then
                    Using errorResponse As Stream = e.Response.GetResponseStream()
                        Using reader As StreamReader = New StreamReader(errorResponse)
                            response = "***ERROR***|" & reader.ReadToEnd()
                        End Using
                    End Using
                Else
                    response = "***ERROR***|" & e.Message
                End If
            Else
                response = "***ERROR***|" & e.Message
            End If
        End Try
        Return response

    End Function

    ''' <summary>
    ''' Latitude and longitude are held as text and converted with CDbl, which uses the current
    ''' culture.
    ''' </summary>
    Public Function JSONLocationOpenClosed(ByVal Location As clsLocation, ByVal OpenClose As String) As String

        ' Writes the whole location back: LocationName serves as both name and internalName, Mobil
        ' 0 becomes "fixed" and anything else "mobile", and tabType is "standard".
        Dim sb As StringBuilder = New StringBuilder()
        Dim sw As StringWriter = New StringWriter(sb)

        Using writer As JsonWriter = New JsonTextWriter(sw)
            writer.WriteStartObject()

            writer.WritePropertyName("id")
            writer.WriteValue(Location.ID)

            writer.WritePropertyName("name")
            writer.WriteValue(Location.LocationName)

            writer.WritePropertyName("internalName")
            writer.WriteValue(Location.LocationName)

            writer.WritePropertyName("mobility")
            If Location.Mobil = 0 Then
                writer.WriteValue("fixed")
            Else
                writer.WriteValue("mobile")
            End If

            writer.WritePropertyName("address")
            writer.WriteStartObject()

            writer.WritePropertyName("line1")
            writer.WriteValue(Location.Strasse1)

            writer.WritePropertyName("city")
            writer.WriteValue(Location.Ort)

            writer.WritePropertyName("postalCode")
            writer.WriteValue(Location.PLZ)

            writer.WritePropertyName("country")
            writer.WriteValue(Location.Land)
            writer.WriteEndObject()

            writer.WritePropertyName("phoneNumber")
            writer.WriteValue(Location.Telefon)

            writer.WritePropertyName("latitude")
            ' Latitude and Longitude must hold text that CDbl accepts; an empty or non-numeric
            ' value throws, and the request is not sent.
            writer.WriteValue(CDbl(Location.Latitude))

            writer.WritePropertyName("longitude")
            writer.WriteValue(CDbl(Location.Longitude))

            writer.WritePropertyName("tabType")
            writer.WriteValue("standard")

            writer.WritePropertyName("availability")
            writer.WriteValue(OpenClose)

            writer.WriteEndObject()
        End Using

        JSONLocationOpenClosed = sw.ToString
    End Function

#End Region

    ''' <summary>
    ''' Ctrl+C opens the configuration dialog modally, with the timer off so that no pass runs while
    ''' settings are being edited.
    ''' </summary>
    Private Sub mFenster_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.Control And e.KeyCode = Keys.C Then
            timer1.Enabled = False
            Dim mAppConfig As New FrmAppConfig
            mAppConfig.ShowDialog()
            timer1.Enabled = True
        End If
    End Sub

End Class
