''' <summary>
''' Shows a Crystal Reports layout file, bound to a DataSet, in a modal viewer window and translates
''' its texts when the user's language setting is above zero. StarteCrystalReportsListenDruck loads
''' the layout into the oRpt field, translates text objects in the sections and their subreports,
''' hands the report to the viewer and blocks in ShowDialog. The Closing handler disposes oRpt. The
''' Shown handler translates the viewer's status-bar labels once per form instance.
''' </summary>
Public Class FrmCrystalReports

    ''' <summary>
    ''' Holds the report from loading until the form closes, when the Closing handler disposes it.
    ''' </summary>
    Friend WithEvents oRpt As CrystalDecisions.CrystalReports.Engine.ReportDocument

    ''' <summary>
    ''' Layout is a file path to a report layout. GruppierungsLeiste only decides whether the
    ''' viewer's group tree button is visible.
    ''' </summary>
    Friend Sub StarteCrystalReportsListenDruck(ByVal Ds As DataSet,
                                               ByVal Layout As String,
                                               Optional ByVal GruppierungsLeiste As Boolean = False)
        Cursor.Current = Cursors.WaitCursor
        Try
            ' If the file is missing, message 81 is shown and the form never opens.
            If IO.File.Exists(Layout) = False Then
                mel.Message(81) 'Das Layout  ist nicht vorhanden !
                Exit Sub
            End If

            TopMost = True
            Dim oTxtObj As CrystalDecisions.CrystalReports.Engine.TextObject
            Dim RoSections As CrystalDecisions.CrystalReports.Engine.ReportObjects
            Dim Section As CrystalDecisions.CrystalReports.Engine.Section
            Dim RoObj As CrystalDecisions.CrystalReports.Engine.ReportObject
            Dim oSubReportObjekt As CrystalDecisions.CrystalReports.Engine.SubreportObject
            Dim OSUBRPT As CrystalDecisions.CrystalReports.Engine.ReportDocument

            Dim RoObjects As CrystalDecisions.CrystalReports.Engine.ReportObjects
            Dim RoObjSub As CrystalDecisions.CrystalReports.Engine.ReportObject
            Dim sText As String

            ' The layout is loaded before Ds is bound, so the translation below works on the
            ' report that will be shown.
            oRpt = New CrystalDecisions.CrystalReports.Engine.ReportDocument
            oRpt.Load(Layout)
            oRpt.SetDataSource(Ds)
            Try
                ' A language setting of 0 keeps the texts exactly as designed in the layout.
                If cnf.UserSprache > 0 Then
                    Dim neuerText As String = ""

                    For Each Section In oRpt.ReportDefinition.Sections
                        RoSections = Section.ReportObjects
                        For Each RoObj In RoSections
                            ' Only subreports placed directly in a section are opened. Their text
                            ' objects are translated, but subreports nested inside them are not
                            ' searched.
                            If RoObj.Kind = CrystalDecisions.[Shared].ReportObjectKind.SubreportObject Then
                                oSubReportObjekt = CType(RoObj, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                                OSUBRPT = oSubReportObjekt.OpenSubreport(oSubReportObjekt.SubreportName)
                                RoObjects = OSUBRPT.ReportDefinition.ReportObjects
                                For Each RoObjSub In RoObjects
                                    If TypeOf RoObjSub Is CrystalDecisions.CrystalReports.Engine.TextObject Then
                                        oTxtObj = CType(RoObjSub, CrystalDecisions.CrystalReports.Engine.TextObject)
                                        ' Empty texts are skipped, so TransText only receives
                                        ' non-empty strings.
                                        If oTxtObj.Text <> "" Then
                                            sText = oTxtObj.Text
                                            neuerText = mu.TransText(sText)
                                            oTxtObj.Text = neuerText
                                        End If
                                    End If

                                Next
                            ElseIf TypeOf RoObj Is CrystalDecisions.CrystalReports.Engine.TextObject Then
                                oTxtObj = CType(RoObj, CrystalDecisions.CrystalReports.Engine.TextObject)
                                If oTxtObj.Text <> "" Then
                                    sText = oTxtObj.Text
                                    neuerText = mu.TransText(sText)
                                    oTxtObj.Text = neuerText
                                End If
                            End If
                        Next
                    Next
                End If
            Catch
                ' Any error during translation only sets the flag, and the report is still shown,
                ' possibly only partly translated.
                gbl_ErrorBehandelt = True
            End Try

            CrystalReportViewer1.ReportSource = oRpt
            CrystalReportViewer1.ShowGroupTreeButton = GruppierungsLeiste
            mu.TransWindow(Me)
            Cursor.Current = Cursors.Default
            ' The call blocks until the user closes the window.
            Me.ShowDialog()

        Catch exEngine As CrystalDecisions.CrystalReports.Engine.EngineException
            ' Only engine errors are caught here: the report is disposed and a print error message
            ' is shown. Other exceptions reach the caller.
            gbl_ErrorBehandelt = True
            If oRpt IsNot Nothing Then oRpt.Dispose()
            mel.Message(MessageEnum.DruckError) 'den Bericht kann nicht gedruckt werden 
            Exit Sub
        End Try
    End Sub
    Private Sub FrmCrystalReports_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If oRpt IsNot Nothing Then oRpt.Dispose()
    End Sub
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub FrmCrystalReports_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        'Überprüfen, ob das Formular nach dem Schließen erneut angezeigt wird. Andernfalls 
        'führt das zu einer Ausnahme, da die Anwendungsressourcen von CrystalReportViewer 
        'freigegeben werden, wenn das Formular geschlossen wird.

        Static bIsFirstLoad As Boolean
        ' The Static local keeps its value between calls on this form instance, so the panels are
        ' translated only on the first Shown event.
        If (bIsFirstLoad) Then

            Exit Sub
        End If
        bIsFirstLoad = True

        'Keine Ausnahmebehandlungsblöcke rund um den folgenden Code verwenden.
        ' Andernfalls wird die Berichtsanwendung die Ausnahme abfangen und behandeln.

        If cnf.UserSprache = 0 Then Exit Sub
        'Durchlaufen aller Objekte im 'CrystalReportViewer' und Suchen
        'der Statusleistenobjekte. Dadurch werden die Seiten-
        'informationen für die aktuelle, die gesamten Seiten und die Zoomstufe
        'zurückgesetzt und angezeigt.
        For Each ctl As Control In Me.CrystalReportViewer1.Controls
            If TypeOf ctl Is StatusBar Then
                Dim oStatusLeiste As StatusBar = CType(ctl, StatusBar)
                Dim oPanels As StatusBar.StatusBarPanelCollection = oStatusLeiste.Panels
                For Each SPanel As StatusBarPanel In oPanels
                    Dim temp As String = SPanel.Text
                    If temp.Length > 0 Then
                        ' The label is replaced by its translation and the rest of the text is
                        ' kept. For example, "Aktuelle Seite: 3" has a 15-character label, so
                        ' Substring(15) keeps " 3". This assumes the label sits at the start of
                        ' the panel text.
                        If InStr(temp, "Aktuelle Seite:") > 0 Then
                            SPanel.Text = mu.TransText("Aktuelle Seite:") + temp.Substring(15)
                        ElseIf InStr(temp, "Seiten gesamt:") > 0 Then
                            ' "Seiten gesamt:" is 14 characters long, so only the page count after
                            ' it is kept.
                            SPanel.Text = mu.TransText("Seiten gesamt:") + temp.Substring(14)
                        ElseIf InStr(temp, "Zoomfaktor:") > 0 Then
                            ' "Zoomfaktor:" is 11 characters long, so only the zoom value after it
                            ' is kept.
                            SPanel.Text = mu.TransText("Zoomfaktor:") + temp.Substring(11)
                        End If
                    End If
                Next
                ' Redraws the status bar so the translated panel texts appear at once.
                oStatusLeiste.Refresh()
            End If
        Next

    End Sub
End Class
