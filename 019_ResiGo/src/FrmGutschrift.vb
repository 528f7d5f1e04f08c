' A modal dialog that books a credit note (Gutschrift) for one account and can print it.
' StarteGutschrift fills the layout and footer combos, restores saved settings, and blocks in
' ShowDialog until a toolstrip command hides the form. Every toolstrip button goes through
' ToolStripButton_Click, which calls SpeicherBeleg. SpeicherBeleg creates the bill through
' ClsRechnungsGutschrift once and keeps it in cBill, so later clicks only update its texts. When
' the account was paid by PayPal, PaypalStorno reverses the original payment before anything is
' booked. The layout and footer choices are saved to a parameter file when the dialog closes.
Imports cDruckDocument

Public Class FrmGutschrift

#Region "Deklarationen" '=============================================

    ''' <summary>
    ''' Value returned by StarteGutschrift. It starts True and is changed only by the "ende"
    ''' command, which sets it to whether a bill exists.
    ''' </summary>
    Private OK As Boolean = True
    Private SelectetDocumentenName As String
    ''' <summary>
    ''' Dokumente entries for invoice layouts; the combo shows their DisplayName, and the selection
    ''' handler maps it back to FullName.
    ''' </summary>
    Private DokumenteArray As ArrayList
    Private PParm As New ClsPrintParm
    Private cGut As ClsRechnungsGutschrift 'Funktionsklasse für Rückzahlungen.
    Private mKontoNr As Integer = 0 'Konto das hier verarbeitet werden soll
    ''' <summary>
    ''' Stays Nothing until SpeicherBeleg succeeds once; after that, further saves reuse this bill
    ''' instead of creating another.
    ''' </summary>
    Private cBill As ClsBill
    Private mBillNr As String = ""

    'Parameter
    Private ParameterDateiName As String = modResiStart.gbl_AppPfad & "GutParms.dat"
    ''' <summary>
    ''' Replaced by the instance loaded from ParameterDateiName in StarteGutschrift.
    ''' </summary>
    Private cPara As New cParms

    Private mGastID As Integer 'ermittelt für Arbeitprotokoll

    ''' <summary>
    ''' Reset on every click; set when the PayPal reversal path runs, and then the success report
    ''' and hide after printing are skipped.
    ''' </summary>
    Private iIsPaypal As Boolean = False

#End Region

#Region "Initialisierungen" '=========================================

    ''' <summary>
    ''' Returns only after the form is hidden by a toolstrip command, because ShowDialog blocks
    ''' until then.
    ''' </summary>
    Friend Function StarteGutschrift(ByVal KontoNr As Integer) As Boolean
        'Start nach Rechnungsdruck. Falls Konto nicht neu Eröffnet werden soll Option deaktivieren.
        mKontoNr = KontoNr
        ' For account type 3 the new-account option is disabled and deletion is preselected.
        If modResiStart.Blog.Buchung.GetKontenTyp(mKontoNr) = 3 Then
            rbNeuKonto.Enabled = False
            rbDelete.Checked = True
        End If

        ' Must run before the layout check below, because that check disables buttons that exist
        ' only after ToolStripInit.
        Me.ToolStripInit()
        'DokumentenListe einlesen und Combo füllen.
        DokumenteArray = PParm.LoadDocuNamen(drDocumentenTypen.Rechnung)
        comDruckLayout.BeginUpdate()
        comDruckLayout.Items.Clear()
        ' With no layouts, printing is impossible, so both print buttons are disabled by their Tag
        ' and the layout controls are greyed out.
        If DokumenteArray.Count < 1 Then
            comDruckLayout.EndUpdate()
            Dim ts As System.Windows.Forms.ToolStripItem
            For Each ts In ToolStrip1.Items
                If ts.Tag IsNot Nothing Then
                    Select Case ts.Tag.ToString
                        Case "druck", "printer"
                            ts.Enabled = False
                    End Select
                End If
            Next
            modResiStart.Mel.Message(81)
            lblDrucklayout.Enabled = False
            comDruckLayout.Enabled = False
        Else
            Dim DokuItem As Dokumente
            For Each DokuItem In DokumenteArray
                comDruckLayout.Items.Add(DokuItem.DisplayName)
            Next
            ' Sorting comes before choosing index 0, so the alphabetically first layout is
            ' selected; the selection change sets SelectetDocumentenName.
            comDruckLayout.Sorted = True
            comDruckLayout.EndUpdate()
            comDruckLayout.SelectedIndex = 0
        End If

        'SchnellSrachKommbo füllen
        With cbFussText
            Dim Ftx As clsFussText
            .Items.Clear()
            ' The blank first entry lets the user choose no footer text.
            .Items.Add("")
            For Each Ftx In modResiStart.Bbl_Stm.Fusstexte
                If Ftx.LayoutArt = LayoutArten.Alle Or Ftx.LayoutArt = LayoutArten.Alle Then
                    .Items.Add(Ftx.Kennung)
                End If
            Next
        End With

        'Parameter laden
        cPara = cParms.LoadState(ParameterDateiName)
        ' Saved values override the defaults only when they are non-empty.
        If cPara.Vorlage <> "" Then comDruckLayout.Text = cPara.Vorlage
        If cPara.FussText <> "" Then cbFussText.Text = cPara.FussText

        modResiStart.Mu.TransWindow(Me)
        Me.ShowDialog()
        Return OK
    End Function

    ''' <summary>
    ''' Gruppe and Total are saved as False here, whatever they held when loaded.
    ''' </summary>
    Private Sub SchreibeParameter()
        cPara.FussText = cbFussText.Text
        cPara.Vorlage = comDruckLayout.Text
        cPara.Gruppe = False
        cPara.Total = False
        cPara.SaveState(ParameterDateiName)
    End Sub

#End Region

    'Events'===============================================================

    Private Sub comDruckLayout_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comDruckLayout.SelectedIndexChanged
        ' A linear search by display name, where the first match wins. If nothing matches, the
        ' previously chosen FullName is kept.
        Dim MyName As String = comDruckLayout.SelectedItem.ToString
        For Each DokuItem As Dokumente In DokumenteArray
            If DokuItem.DisplayName = MyName Then
                SelectetDocumentenName = DokuItem.FullName
                Exit Sub
            End If
        Next
    End Sub

#Region "ToolStrip" '=================================================

    Private Sub ToolStrip1_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseHover
        ToolStrip1.Focus()
    End Sub

    ''' <summary>
    ''' The Tag strings are the command keys read by ToolStripButton_Click and by the disabling loop
    ''' in StarteGutschrift. Each call appends the buttons again, so it runs once per dialog.
    ''' </summary>
    Private Sub ToolStripInit() 'ToolStrip final fuellen
        Dim b As System.Windows.Forms.ToolStripButton
        Dim Seperator As System.Windows.Forms.ToolStripSeparator

        With ToolStrip1
            .BackColor = modResiStart.lay.BackColor2Tool
            .ForeColor = modResiStart.lay.ForeColorTool
            .ImageScalingSize = New Size(40, 35)
            .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            .GripStyle = ToolStripGripStyle.Hidden
            .ImageList = modResiStart.Gbl_Li 'ImageList1
        End With

        'Nur Buchen
        b = New System.Windows.Forms.ToolStripButton
        With b
            .Tag = "buch"
            .Text = "Nur Buchen"
            .ToolTipText = "Buchen ohne drucken. [F8]"
            .ImageIndex = 9
            .TextImageRelation = TextImageRelation.ImageAboveText

            AddHandler b.Click, AddressOf ToolStripButton_Click
        End With
        ToolStrip1.Items.Add(b)
        '>>Seperator
        Seperator = New ToolStripSeparator
        ToolStrip1.Items.Add(Seperator)

        'Drucken
        b = New System.Windows.Forms.ToolStripButton
        With b
            .Tag = "druck"
            .Text = "Drucken"
            .ToolTipText = "Gutschrift drucken. [F9]"
            .ImageIndex = 14
            .TextImageRelation = TextImageRelation.ImageAboveText

            AddHandler b.Click, AddressOf ToolStripButton_Click
        End With
        ToolStrip1.Items.Add(b)

        'Drucker auswählen
        b = New System.Windows.Forms.ToolStripButton
        With b
            .Tag = "printer"
            .Text = "Druckerauswahl"
            .ToolTipText = "Drucker für Ausgabe bestimmen."
            .ImageIndex = 13
            .TextImageRelation = TextImageRelation.ImageAboveText

            AddHandler b.Click, AddressOf ToolStripButton_Click
        End With
        ToolStrip1.Items.Add(b)

        '>>Seperator
        Seperator = New ToolStripSeparator
        ToolStrip1.Items.Add(Seperator)

        'Beenden
        b = New System.Windows.Forms.ToolStripButton
        With b
            .Tag = "ende"
            .Text = "Beenden"
            .ToolTipText = "Beendet die Arbeit und schliesst das Fenster. [F4]"
            .ImageIndex = 4
            .TextImageRelation = TextImageRelation.ImageAboveText

            AddHandler b.Click, AddressOf ToolStripButton_Click
        End With
        ToolStrip1.Items.Add(b)
    End Sub

#End Region

#Region "Execute"

    ''' <summary>
    ''' Set for the length of a click so that a second click arriving meanwhile is ignored.
    ''' </summary>
    Dim ep As Boolean 'exekutions-sperre

    Private Sub ToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ep Then Exit Sub
        ep = True

        iIsPaypal = False

        'Hilfsvariable für direkte Auswertung
        Dim t As System.Windows.Forms.ToolStripButton = CType(sender, System.Windows.Forms.ToolStripButton)

        ' Dispatches on the button Tag set in ToolStripInit.
        Select Case t.Tag.ToString
            Case "buch"
                'Nur Buchen
                If Me.SpeicherBeleg Then
                    Me.SchreibeParameter()
                    modResiStart.Fl.SchreibArbeitsProtokoll(modResiStart.Mu.TransText("Gutschrift"), mGastID, "")
                    Me.Hide()
                End If
            Case "druck" 'to Printer
                If Me.SpeicherBeleg() Then
                    ' Printing is skipped when no layout is selected, but the booking is still
                    ' reported and the form hidden.
                    If SelectetDocumentenName <> "" Then
                        cBill.PrintBill(SelectetDocumentenName, False)
                    End If 'If SelectetDocumentenName <> ""
                    If Not iIsPaypal Then
                        ISBuchungOK()
                    End If
                End If
            Case "printer" 'to anderen Drucker
                Dim pDialog As PrintDialog = New PrintDialog()
                Try
                    ' A cancelled dialog or an exception clears pDialog, and in that case nothing
                    ' is booked or printed.
                    If pDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                        pDialog = Nothing
                    End If
                Catch ex As Exception
                    modResiStart.gbl_ErrorBehandelt = True
                    modResiStart.Mel.Message(61)
                    pDialog = Nothing
                End Try

                If Not IsNothing(pDialog) Then
                    If Me.SpeicherBeleg() Then
                        If SelectetDocumentenName <> "" Then
                            cBill.PrintDuckerauswahl(SelectetDocumentenName, pDialog, False)
                        End If 'If SelectetDocumentenName <> ""
                        If Not iIsPaypal Then
                            ISBuchungOK()
                        End If
                    End If
                End If
            Case "ende" 'Beenden
                ' True only if a bill was created during this dialog session, so the caller can
                ' tell whether anything was booked.
                OK = cBill IsNot Nothing
                Me.SchreibeParameter()
                Me.Hide()
        End Select

        ep = False
    End Sub

    ''' <summary>
    ''' Shows the bill number, saves the settings, writes the work log and hides the form, which
    ''' ends ShowDialog in StarteGutschrift.
    ''' </summary>
    Private Sub ISBuchungOK()
        modResiStart.Mel.Variablele_1 = cBill.BillNrInt.ToString
        modResiStart.Mel.Message(228) 'StornoOK = Nummer: {-}.
        Me.SchreibeParameter()
        modResiStart.Fl.SchreibArbeitsProtokoll(modResiStart.Mu.TransText("Rechnungsgutschrift"), mGastID, "")
        Me.Hide()
    End Sub


#End Region

#Region "Functions"

    ''' <summary>
    ''' Returns True when cBill holds a bill with the current footer and free texts. The PayPal
    ''' check runs only while no bill exists yet.
    ''' </summary>
    Private Function SpeicherBeleg() As Boolean

        'Rückgabewert
        Dim bOK As Boolean = False

        'Variablen
        Dim cBill_Query As New ClsBill(mKontoNr)

        ' The query parameter is the CID prefix joined with the bill number of the account's
        ' current bill.
        Dim Sql$ = modResiStart.Fl.ImplantSQL("SELECT PaypalID From Bills WHERE BillNr={$};", New Object() {modResiStart.Cnf.CID & cBill_Query.BillNr})
        cBill_Query.PaypalID = modResiStart.Con.ExecuteSCString(Sql)
        If cBill Is Nothing Then
        If Not IsNothing(cBill_Query.ZahlartItems) Then
            ' Only the first payment item decides the PayPal path, and only when a PayPal ID is
            ' stored for the bill.
            If cBill_Query.ZahlartItems(0).ZahlWegGruppe = ZahlArten.Paypal Then
                If cBill_Query.PaypalID <> "" Then
                    iIsPaypal = True
                    'Paypal-Gutschrift definitiv nicht möglich, die ursprüngliche Zahlung muss storniert werden.
                    If Not PaypalStorno(cBill_Query.PaypalID, cBill_Query.BillNr) Then
                        Return False
                    End If
                End If
            End If
        Else
            ' Missing payment items are only logged; booking continues without the PayPal check.
            modResiStart.Fl.SchreibProblemLog("SpeicherBeleg - ZahlartItems = Nothing - KontoNr: " & mKontoNr)
        End If
        End If

        If cBill Is Nothing Then
            'Konto ist noch nicht abgeschlossen, Es wird erst abgeschlossen, und dann gutgeschrieben.
            cGut = New ClsRechnungsGutschrift(mKontoNr, rbNeuKonto.Checked) 'ok.
            'Beleg erstellen
            cBill = cGut.NewBill
            ' If NewBill returns Nothing, the result stays False and cBill stays Nothing, so the
            ' next click repeats the creation.
            If cBill IsNot Nothing Then
                cBill.OPSchreiben() 'ok.
                cBill.FussText = txtFusstext.Text 'zur Info dass des eine Gutschrift ist.
                cBill.Zusatztext = tbFreitext.Text
                mBillNr = cBill.BillNr
                bOK = True
            End If
        Else
            'Konto ist bereits abgeschlossen. Der Drucklauf waar bereits da. Hier wird nur ein Beleg erstellt
            'der bereits erstellt wurde beim Kontenabschluss.
            cBill.FussText = txtFusstext.Text 'zur Info dass des eine Gutschrift ist.
            cBill.Zusatztext = tbFreitext.Text
            bOK = True
        End If

        ' The guest ID is kept for the work-log entries written after a successful booking.
        mGastID = cGut.GastID
        Return bOK

    End Function

    ''' <summary>
    ''' Runs the PayPal reversal form and treats any response containing the error marker as
    ''' failure. The shown message is the second '|'-separated field of the response.
    ''' </summary>
    Private Function PaypalStorno(ByVal PayPalID As String, ByVal BillNr As String) As Boolean
        Dim FrmPcStorno As New FrmPaypalStorno
        FrmPcStorno.StartePaypalStorno(PayPalID, BillNr)
        If FrmPcStorno.Response.IndexOf("***ERROR***") > -1 Then
            'Fehlermeldung anzeigen
            Dim t As String = FrmPcStorno.Response
            Dim sArr() As String = t.Split("|"c)
            ' Assumes an error response contains at least one '|'; the text after it is the part
            ' shown to the user.
            modResiStart.Mel.Variablele_1 = sArr(1) '2.Teil der Ausgabe
            modResiStart.Mel.Message(212)
            Return False
        End If
        Return True
    End Function

#End Region

End Class
