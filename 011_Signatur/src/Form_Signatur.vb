' Runs as a tray application that signs pending receipt requests: on load it sets up the signing
' library, then a timer polls the Signatur table and writes each result back. The load handler
' resolves the certificate serial and provider id (zdaId) into fields that every later signing
' call reuses. The timer tick and the closing handler share the BinAmArbeiten and JetztBeenden
' flags, so a close requested mid-tick waits until the tick finishes. The tray icon shows the last
' outcome: white while starting, green after success, red after any failure.
Imports System.Text
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.IO
Imports System
Imports System.Version
Imports clsDB
Imports Registrierkasse
Imports System.Security.Cryptography.X509Certificates

Public Class FrmSignatur

    Private ContextMenu1 As New ContextMenu
    Private IconError As Icon
    Private IconOK As Icon
    Private IconAktion As Icon
    ''' <summary>
    ''' When True, the timer tick writes progress and error text to the labels. The tray menu sets
    ''' it to True when showing the window and to False when ending.
    ''' </summary>
    Private mFensterOffen As Boolean = True
    ''' <summary>
    ''' Set only by Button6 after confirmation. The closing handler cancels every close while this
    ''' is still False.
    ''' </summary>
    Private iBeenden As Boolean = False
    ''' <summary>
    ''' Set when a close was cancelled. The next timer tick sees it and retries Me.Close.
    ''' </summary>
    Private JetztBeenden As Boolean = False
    Private BinAmArbeiten As Boolean = False

    Private rkw As RKWrapper
    ''' <summary>
    ''' Filled by rkw.GetInfo and passed to every StartSignature call, and also stored in
    ''' Fiskal.ZertifikatKennung.
    ''' </summary>
    Private zdaId As String
    Private sigCertSerial As String
    Private sigCertSerialTest As String

    Private Sub FrmSignatur_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ' If initialisation fails the form closes before any icon, menu or timer is set up.
        If Not Initialisierung() Then
            Close()
            Exit Sub
        End If
        Timer1.Enabled = False

        pp.IsFiskaltrust = pp.Signature_GetSignierungTyp(eSignierTyp.Fiskaltrust)

        ' Menu order matters: ContextMenuClick treats index 0 as "show window" and any other index
        ' as "end".
        Dim rr As MenuItem
        rr = New MenuItem
        rr.Text = Mu.TransText("Fenster anzeigen")
        AddHandler rr.Click, AddressOf ContextMenuClick
        ContextMenu1.MenuItems.Add(rr)
        rr = New MenuItem
        rr.Text = Mu.TransText("ResiGo Signatur beenden")
        AddHandler rr.Click, AddressOf ContextMenuClick
        ContextMenu1.MenuItems.Add(rr)

        IconError = New Icon(GetType(FrmSignatur), "Red.ico")
        IconOK = New Icon(GetType(FrmSignatur), "Green.ico")
        IconAktion = New Icon(GetType(FrmSignatur), "White.ico")
        NotifyIcon1.Icon = IconAktion
        NotifyIcon1.Text = "ResiGo Signatur"
        NotifyIcon1.Visible = True
        NotifyIcon1.ContextMenu = ContextMenu1

        Mu.TrasWindow(Me)

        NotifyIcon1.Icon = IconAktion

        ' PruefenachSignatur returns False on every path, so the signing library is set up on each
        ' load. A missing Cashboxid only adds the error text and red icon.
        If Not PruefenachSignatur() Then
            Try
                rkw = New RKWrapper

                Dim ZertifikatZDA As X509Certificate
                Dim ZertifikatSig As X509Certificate

                Dim LastError As Integer = rkw.GetInfo(zdaId, ZertifikatZDA, ZertifikatSig)
                ' GetInfo returns an Integer error code. Any nonzero value counts as True here, so
                ' 0 means success.
                If LastError Then
                    Label2.Text = rkw.LastError
                    BtnAngehalten.Visible = True
                    NotifyIcon1.Icon = IconError
                    RKWrapper.UnloadCryptoLibrary()
                Else
                    ' The serial of the ZDA certificate, not of the signature certificate, becomes
                    ' the serial that is passed to signing and stored in Fiskal.
                    sigCertSerial = ZertifikatZDA.GetSerialNumberString()
                    sigCertSerialTest = sigCertSerial
                    UpdateZertifikat(sigCertSerial)
                    UpdateAnbieter(zdaId)

                    Timer1.Interval = 500
                    Timer1.Enabled = True
                    NotifyIcon1.Icon = IconOK
                End If
            Catch ex As Exception
                sigCertSerialTest = ""
                pp.ErrorBehandelt = True
                Label2.Text = ex.Message
                BtnAngehalten.Visible = True

                NotifyIcon1.Icon = IconError
                RKWrapper.UnloadCryptoLibrary()

                rkw = Nothing
            End Try
            ' The timer is started whether setup succeeded or failed. After an exception rkw is
            ' Nothing and is passed on as such to StartSignature.
            Timer1.Interval = 500
            Timer1.Enabled = True
        End If


    End Sub

    Private Function PruefenachSignatur() As Boolean
        Dim btOk As Boolean = False

        Dim sqlStr As String
        sqlStr = "SELECT Cashboxid FROM Fiskal"

        Dim zw As String = pp.ConDB.ExecuteSCString(sqlStr)

        If zw = "" Then
            Label2.Text = "Es ist keine Signatur vorhanden"
            NotifyIcon1.Icon = IconError
            btOk = False
        End If

        Return btOk

    End Function

    Protected Sub ContextMenuClick(sender As Object, e As System.EventArgs)
        If CType(sender, MenuItem).Index = 0 Then
            mFensterOffen = True
            Me.WindowState = FormWindowState.Normal
            Me.Show()

        Else
            If Mel.Message("Soll die Signatur.exe wirklich beendet werden?", "Beenden", "FRAGE", "Ja", "Nein") = 1 Then
                mFensterOffen = False
                Me.Close()
            End If
        End If

    End Sub

    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        Me.Hide()
    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        If Mel.Message("Soll die ResiGosignatur.exe wirklich beendet werden?", "Beenden", "FRAGE", "Ja", "Nein") = 1 Then
            NotifyIcon1.Visible = True
            NotifyIcon1.Dispose()

            iBeenden = True
            Me.Close()
        End If
    End Sub

    Private Sub FrmPBPrinter_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs)

        ' The close is allowed only when no tick is running and Button6 confirmed the exit.
        ' Otherwise it is cancelled and flagged so a later tick can try again.
        If BinAmArbeiten = True Or Not iBeenden Then
            JetztBeenden = True
            e.Cancel = True
        Else
            Timer1.Enabled = False

            ' trennen der Datenbankverbindungen
            If IsNothing(pp) = False Then

                If IsNothing(pp.ConDB) = False Then
                    pp.ConDB.CloseConection()
                End If

                If IsNothing(pp.ConSys) = False Then
                    pp.ConSys.CloseConection()
                End If

                If IsNothing(pp.ConSig) = False Then
                    pp.ConSig.CloseConection()
                End If
            End If
        End If

    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' Static guard against re-entry, because Application.DoEvents at the end of the tick can
        ' pump another Tick message.
        Static bTickBusy As Boolean
        lblAktion.Text = ""
        Label2.Text = ""

        If JetztBeenden = True Then
            BinAmArbeiten = False
            Me.Close()
        End If

        If Not bTickBusy Then
            ' A DBStop.dat file in pp.Path pauses all processing until it is removed. Ticks keep
            ' firing but do nothing.
            If Not File.Exists(pp.Path & "DBStop.dat") Then
                bTickBusy = True

                BinAmArbeiten = True
                ' The timer is stopped while requests are handled and restarted afterwards, so a
                ' long batch is never overlapped by the next 500 ms tick.
                Timer1.Enabled = False
                Try
                    If mFensterOffen = True Then
                        lblAktion.Text = "Prüfe auf Anfragen"
                        lblAktion.Refresh()
                    End If

                    If PruefeAnfragen() = False Then
                        lblAktion.Text = "Keine Anfragen vorhanden"
                        lblAktion.Refresh()
                    End If
                Catch ex As Exception
                    pp.ErrorBehandelt = True
                    NotifyIcon1.Icon = IconError
                    If mFensterOffen = True Then
                        Label2.Text = ex.Message
                    End If
                End Try
                Timer1.Enabled = True
                bTickBusy = False
                BinAmArbeiten = False
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True if at least one unfinished request was found, even if its signing failed.
    ''' </summary>
    Private Function PruefeAnfragen() As Boolean
        Dim bFound As Boolean = False
        Dim TXT As String
        Dim sqlStr As String
        Dim Liste As New List(Of String)

        TXT = ""

        Dim Daten As New List(Of Anfragen)
        sqlStr = "Select ID, TXT FROM Signatur WHERE ERLEDIGT = {!} ORDER BY ID;"

        sqlStr = pp.ConSig.ImplantSQL(sqlStr, False)
        ' All pending rows are read into Daten and the reader is closed before any UPDATE, so the
        ' same pp.ConSig connection can run the updates afterwards.
        pp.ConSig.ReaderRead(sqlStr)

        While pp.ConSig.Read
            Dim NewImport As New Anfragen
            NewImport.ID = pp.ConSig.GetInt(0)
            NewImport.Text = pp.ConSig.GetString(1)
            Daten.Add(NewImport)
            bFound = True
            TXT = TXT & NewImport.Text & vbNewLine


        End While
        pp.ConSig.ReaderClos()

        If Daten.Count > 0 Then
            lblAktion.Text = "Verarbeite Anfragen"
            lblAktion.Refresh()
        End If

        For Each r In Daten

            ' Marker rows that only test whether the process responds are answered with "OK" and
            ' closed without signing.
            If r.Text = "**EXEPRUEFUNG**" Then
                ' nur einen Datumscheck
                sqlStr = pp.ConSig.ImplantSQL("UPDATE Signatur Set Signatur={$}, Erledigt = {!} WHERE ID={#}", "OK", True, r.ID)
                pp.ConSig.ExecuteNQ(sqlStr)
            Else
                ' StartSignature fills the result properties of r (Header, Signatur, Fehler and so
                ' on), which the UPDATE below then stores. It returns True on error.
                Dim bDekl As New clsAtrust
                Dim bFehler As Boolean = bDekl.StartSignature(r, rkw, zdaId, sigCertSerial)
                If bFehler Then
                    ' The icon reflects only the most recent request. Three requests that fail,
                    ' fail and succeed end with the green icon.
                    NotifyIcon1.Icon = IconError
                Else
                    NotifyIcon1.Icon = IconOK
                End If

                ' The row is marked Erledigt even when signing reported an error, so a failed
                ' request is not retried; the error goes to the Fehler column. Differenz is stored
                ' in the Dauer column.
                sqlStr = pp.ConSig.ImplantSQL("UPDATE Signatur Set Header={$}, Signatur = {$}, Fehler = {$}, Caption = {$}, Erledigt = {!}, Dauer = {$}, Payload = {$}, Information = {$}, Belegtyp = {#}, Status = {#} WHERE ID={#}", r.Header, r.Signatur, r.Fehler, r.Caption, True, r.Differenz, r.Payload, r.Information, r.Belegart, r.Status, r.ID)
                pp.ConSig.ExecuteNQ(sqlStr)
            End If
        Next


        Return bFound

    End Function

    Private Sub UpdateZertifikat(pZerti As String)
        ' An empty serial leaves the stored value untouched. The UPDATE has no WHERE clause, so it
        ' sets every row in Fiskal.
        If pZerti = "" Then Exit Sub
        Dim sqlStr As String = "UPDATE Fiskal Set ZertifikatSeriennummer={$}"
        sqlStr = pp.ConDB.ImplantSQL(sqlStr, pZerti)
        pp.ConDB.ExecuteNQ(sqlStr)
    End Sub

    Private Sub UpdateAnbieter(pAnbieter As String)
        If pAnbieter = "" Then Exit Sub
        Dim sqlStr As String = "UPDATE Fiskal Set ZertifikatKennung={$}"
        sqlStr = pp.ConDB.ImplantSQL(sqlStr, pAnbieter)
        pp.ConDB.ExecuteNQ(sqlStr)
    End Sub


    ''' <summary>
    ''' Only resets the error display and reruns the Cashboxid check. It does not recreate rkw, so a
    ''' failed library setup stays failed.
    ''' </summary>
    Private Sub BtnAngehalten_Click(sender As System.Object, e As System.EventArgs) Handles BtnAngehalten.Click
        BtnAngehalten.Visible = False
        NotifyIcon1.Icon = IconOK
        Label2.Text = ""
        PruefenachSignatur()
    End Sub

    Private Function GetStatus() As eStatus
        Dim sqlStr As String
        Dim stat As Integer = eStatus.KeinFehler

        sqlStr = "SELECT Status FROM FiskalSTATUS"

        ' If the query throws, the error is only flagged and eStatus.KeinFehler is returned as the
        ' default.
        Try
            stat = pp.ConDB.ExecuteSCInt(sqlStr)
        Catch ex As Exception
            pp.ErrorBehandelt = True
        End Try

        Return stat

    End Function

End Class

''' <summary>
''' One row of the Signatur table. ID and Text come from the query, and the remaining properties are
''' filled during signing and written back by PruefeAnfragen.
''' </summary>
Class Anfragen
    Property ID As Integer
    Property Text As String
    Property Signatur As String
    Property Fehler As String
    Property Payload As String
    Property Header As String
    Property Differenz As Double
    Property Status As eStatus = eStatus.KeinFehler
    Property Caption As String = ""
    Property Information As String = ""
    Property Belegart As Integer = 0
End Class
