' Prints a ClsDruckDocument through a System.Drawing PrintDocument in one of three ways: directly,
' after a print dialog, or in a preview window. The constructor sets the margins and orientation
' and reads the four watermark texts. pdoc_PrintPage runs once per page. On its first call it
' decides whether everything fits on one page or spreads the Mitte1 zones over several pages, and
' on every call it draws the areas for the current page through BereichDrucken. mSeite, mSeiten
' and each zone's Seite and Gedruckt values carry the paging state between page events, and they
' are reset after the last page.
Imports System.Drawing.Printing

Friend Class ClsPrint
    Implements IDisposable

#Region "Declarations"
    ''' <summary>
    ''' Declared WithEvents so that its PrintPage events reach pdoc_PrintPage, which does all the
    ''' drawing; the constructor creates it and Dispose releases it.
    ''' </summary>
    Private WithEvents pdoc As PrintDocument
    ''' <summary>
    ''' Zero-based index of the page being printed in the multi-page layout. Print sets it to 0 and
    ''' the last page event resets it; the single-page path sets it to 1.
    ''' </summary>
    Private mSeite As Integer
    ''' <summary>
    ''' In the multi-page layout this is the index of the last page, which is the page count minus
    ''' one (zones spread over pages 1 to 3 give 2); in the single-page layout it is 1.
    ''' </summary>
    Private mSeiten As Integer
    Private mDoc As ClsDruckDocument
    Private mDokumentID As Integer
    ''' <summary>
    ''' Set by VariablenTausch when a page placeholder was substituted, so that BereichDrucken
    ''' restores the object's TextReal from Text after drawing and the next page substitutes afresh.
    ''' </summary>
    Private mZurücksetzen As Boolean = False
    ''' <summary>
    ''' True only while PrintPreview's dialog is open; it selects the preview watermark.
    ''' </summary>
    Private mIsVorschau As Boolean = False
    Private mIsStorno As Boolean = False
    ''' <summary>
    ''' The four watermark texts, filled once in the constructor; Wasserzeichen also compares
    ''' against mKopieStorno to choose its position.
    ''' </summary>
    Private mVorschauText As String = ""
    Private mStornoText As String = ""
    Private mKopieStorno As String = ""
    Private mKopieText As String = ""
    Private iKopie As Boolean = False
    ''' <summary>
    ''' Passed to Fl.QRCodeCreate when an image object's file name contains the marker "##QR-A4##".
    ''' </summary>
    Public QRCode As String = ""

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Kopie and Storno only choose the watermark; Dokument supplies the margins in millimetres,
    ''' the orientation and all printable areas.
    ''' </summary>
    Friend Sub New(ByVal Dokument As ClsDruckDocument, ByVal Kopie As Boolean, ByVal Storno As Boolean)
        Dim tmpSpache As Integer

        mIsStorno = Storno
        iKopie = Kopie

        ' The texts are fetched through Mu.TransText while Cnf.UserSprache is temporarily set to
        ' Cnf.SystemSpracheNummer; the user's value is put back before the document is built.
        tmpSpache = Cnf.UserSprache
        Cnf.UserSprache = Cnf.SystemSpracheNummer
        mVorschauText = Mu.TransText("Vorschau")
        mStornoText = Mu.TransText("Korrekturstorno")
        mKopieText = Mu.TransText("Kopie")
        mKopieStorno = Mu.TransText("Kopie Korrekturstorno")
        Cnf.UserSprache = tmpSpache

        mDoc = Dokument
        pdoc = New System.Drawing.Printing.PrintDocument
        With pdoc.DefaultPageSettings
            ' PageSettings margins are in hundredths of an inch, hence the conversion; for example
            ' 20 mm becomes 79.
            .Margins.Top = mm2Inch(mDoc.MarginsTop)
            .Margins.Bottom = mm2Inch(mDoc.MarginsBottom)
            .Margins.Left = mm2Inch(mDoc.MarginsLeft)
            .Margins.Right = mm2Inch(mDoc.MarginsRight)
            .Landscape = mDoc.Landscape
        End With
    End Sub
    Friend Sub Print()
        Try
            ' Paging has to start at the first page. Any exception from printing is caught, sets
            ' gbl_ErrorBehandelt and shows the DruckError message instead of propagating.
            mSeite = 0
            pdoc.Print()
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Mel.Message(MessageEnum.DruckError)
        End Try
    End Sub
    ''' <summary>
    ''' If pd is given, its printer settings are taken over and printing starts without showing a
    ''' dialog; otherwise tmpPrintDlg is shown and printing starts only on OK.
    ''' </summary>
    Friend Sub PrintDialog(Optional ByVal pd As PrintDialog = Nothing)
        Dim tmpPrintDlg As New PrintDialog
        Try
            tmpPrintDlg.Document = pdoc

            If Not (IsNothing(pd)) Then
                pdoc.PrinterSettings = pd.PrinterSettings

                ' After the printer settings are replaced, the document's margins and orientation
                ' are written again with the same values as in the constructor.
                With pdoc.DefaultPageSettings
                    .Margins.Top = mm2Inch(mDoc.MarginsTop)
                    .Margins.Bottom = mm2Inch(mDoc.MarginsBottom)
                    .Margins.Left = mm2Inch(mDoc.MarginsLeft)
                    .Margins.Right = mm2Inch(mDoc.MarginsRight)
                    .Landscape = mDoc.Landscape
                End With

                pdoc.Print()
            Else
                If tmpPrintDlg.ShowDialog() = DialogResult.OK Then
                    pdoc.Print()
                End If
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Mel.Message(MessageEnum.DruckError)
        End Try
    End Sub
    Friend Sub PrintPreview()
        Dim mfrmVorschau As New ClsVorschau
        ' Set before the dialog opens, so every page the preview renders gets the preview
        ' watermark; it is cleared on both the normal path and the error path.
        mIsVorschau = True
        Try
            mfrmVorschau.Document = pdoc
            mfrmVorschau.TopMost = True
            mfrmVorschau.WindowState = FormWindowState.Maximized
            mfrmVorschau.ShowDialog()

            mIsVorschau = False
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            mIsVorschau = False
            Mel.Message(MessageEnum.DruckError)
        Finally
            mfrmVorschau.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Releases only pdoc; mDoc stays with the caller.
    ''' </summary>
    Friend Sub Dispose() Implements IDisposable.Dispose
        pdoc.Dispose()
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Drucken"
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Const Topgap As Integer = 1
        Const RightGap As Integer = 1
        Const Bottomgap As Integer = 1
        Const LeftGap As Integer = 1
        ' These Static locals keep their values between page events of this instance.
        ' blnMitteDruck marks that the layout pass has run and SeiteNeu records whether everything
        ' fits on one page. tmpHoehe and Mittehoehe keep Mitte1's height so it can be restored
        ' after BereichDrucken grows it. blnMitteDruck is never set back to False, so the layout
        ' runs only on this instance's first page event and later runs reuse its result.
        Static SeiteNeu As Boolean
        Static blnMitteDruck As Boolean
        Static tmpHoehe As Integer
        Static Mittehoehe As Integer
        Dim Druckoffset As Integer
        Dim Seitenoffset As Integer
        Dim paewidth As Single = e.PageBounds.Width
        ' Half the difference between the page size and the visible clip is taken as the
        ' unprintable offset on each side; for example a page 827 wide with a visible width of 787
        ' gives 20.
        Dim clipLeft As Single = (paewidth - e.Graphics.VisibleClipBounds.Width) / 2
        Dim paeheight As Single = e.PageBounds.Height
        Dim ClipTop As Single = (paeheight - e.Graphics.VisibleClipBounds.Height) / 2
        Dim clipX, clipY, clipW, clipH As Integer 'In 1/100 Inch
        Dim ClipRechts, ClipUnten, ClipOben, ClipLinks As Integer 'In mm

        ' Ränder festlegen (a printer's graphics under Mono report an empty clip: the page then)
        If clipLeft < 0 Or ClipTop < 0 Or e.Graphics.VisibleClipBounds.IsEmpty Then
            clipX = e.PageBounds.X
            clipY = e.PageBounds.Y
            clipW = e.PageBounds.Width
            clipH = e.PageBounds.Height
            clipLeft = 0
            ClipTop = 0
        Else
            clipX = e.Graphics.VisibleClipBounds.X
            clipY = e.Graphics.VisibleClipBounds.Y
            clipW = e.Graphics.VisibleClipBounds.Width
            clipH = e.Graphics.VisibleClipBounds.Height - ClipTop

            ClipLinks = Inch2mm(clipLeft)
            ClipOben = Inch2mm(ClipTop)
        End If

        If pdoc.DefaultPageSettings.Margins.Left > 0 Then
            ' The configured margins are measured from the paper edge, so the unprintable offset
            ' is subtracted first. With a left margin of 79 and clipLeft 20, clipX moves from 0 to
            ' 59 and clipW shrinks by that 59.
            clipX = clipX + CInt(pdoc.DefaultPageSettings.Margins.Left - clipLeft)
            If clipX < 0 Then clipX = 0
            clipW = clipW - clipX
        End If
        If pdoc.DefaultPageSettings.Margins.Right > 0 Then
            ' The right and bottom margins shrink the width and height by the margin minus the
            ' same side offset, with no shift.
            clipW = clipW - CInt(pdoc.DefaultPageSettings.Margins.Right - clipLeft)
        End If
        If pdoc.DefaultPageSettings.Margins.Top > 0 Then
            clipY = clipY + CInt(pdoc.DefaultPageSettings.Margins.Top - ClipTop)
            If clipY < 0 Then clipY = 0
            clipH = clipH - clipY
        End If
        If pdoc.DefaultPageSettings.Margins.Bottom > 0 Then
            clipH = clipH - CInt(pdoc.DefaultPageSettings.Margins.Bottom - ClipTop)
        End If

        Dim NextTopBereich As Integer = 0
        Dim VariableSeite As Integer = 0
        Dim VariableSeiten As Integer = 0
        Dim tmpBer As ClsDruckBereich
        Dim tmpEnd As Integer
        Dim tmpEnd1 As Integer
        Dim tmpEnd2 As Integer
        Dim mZone As ClsDruckZone
        Dim tmpMiddle As Integer
        Dim ZonenCount As Integer
        Dim ZonenIndex As Integer

        ' Layout pass. It measures the areas and decides between a single-page print and a
        ' distribution of the Mitte1 zones over pages.
        If Not (blnMitteDruck) Then
            SeiteNeu = False
            blnMitteDruck = True
            Druckoffset = Inch2mm(clipY)

            Dim tmpKopf1Höhe As Integer = mDoc.Bereiche(drBereichsTypen.Kopf1).Height
            Dim tmpMitteKopf1Höhe As Integer = mDoc.Bereiche(drBereichsTypen.MitteKopf1).Height
            Dim tmpMitteHöhe As Integer = BereichBerechnen(drBereichsTypen.Mitte1, e.Graphics)
            Dim tmpMitteFussHöhe As Integer = BereichBerechnen(drBereichsTypen.MitteFuss1, e.Graphics)
            Dim tmpFussHöhe As Integer = BereichBerechnen(drBereichsTypen.Fuss1, e.Graphics)
            ' The heights of Kopf1 and MitteKopf1 plus the measured heights of Mitte1, MitteFuss1
            ' and Fuss1 (all in mm) are compared with the printable height in mm. BereichBerechnen
            ' also writes the measured heights into stretched objects and their zones.
            If (tmpKopf1Höhe + tmpMitteKopf1Höhe + tmpMitteHöhe + tmpMitteFussHöhe + tmpFussHöhe) > Inch2mm(clipH) Then
                SeiteNeu = False
                Seitenoffset = Inch2mm(clipY)
                tmpBer = mDoc.Bereiche(drBereichsTypen.Kopf2)
                Dim tmpKopf2Höhe As Integer = 0
                Dim tmpMitteKopf2Höhe As Integer = 0
                If Not (tmpBer Is Nothing) Then
                    tmpKopf2Höhe = tmpBer.Height
                    tmpMitteKopf2Höhe = mDoc.Bereiche(drBereichsTypen.MitteKopf2).Height
                End If
                Dim tmpFusses2Höhe As Integer = BereichBerechnen(drBereichsTypen.Fuss2, e.Graphics)
                ' These are the body capacities: the first page carries Kopf1 and MitteKopf1 above
                ' the body, later pages carry Kopf2 and MitteKopf2, and both keep room for Fuss2.
                ' For example, a printable height of 270 with Kopf1 60, MitteKopf1 10 and Fuss2 20
                ' leaves 180 on the first page.
                Dim tmpMitteHöhe2 As Integer = Inch2mm(clipH) - (tmpKopf1Höhe + tmpMitteKopf1Höhe + tmpFusses2Höhe)
                Dim tmpMittehoehe1 As Integer = Inch2mm(clipH) - (tmpKopf2Höhe + tmpMitteKopf2Höhe + tmpFusses2Höhe)

                tmpBer = mDoc.Bereiche(drBereichsTypen.Mitte1)
                Dim GrundPlatzVorhanden As Integer = 0

                If Not (tmpBer Is Nothing) Then
                    mSeiten = 1
                    Dim tmpMitteZoneHöhe2 As Integer = 0
                    ' Zones are filled in order. A zone stays on the current page while the
                    ' running height remains strictly below capacity; otherwise it opens a new
                    ' page and the running height restarts at its own height. With capacity 100
                    ' and zones of 40, 40 and 30, they land on pages 1, 1 and 2, leaving a running
                    ' height of 30. tmpEnd1 counts the zones on the first page.
                    For Each mZone In tmpBer.Zonen
                        If GrundPlatzVorhanden = 0 Then   'Erste Seite
                            tmpMitteZoneHöhe2 = tmpMitteZoneHöhe2 + mZone.Height
                            If tmpMitteZoneHöhe2 < tmpMitteHöhe2 Then
                                mZone.Seite = mSeiten
                                tmpEnd1 += 1
                            Else
                                tmpMitteZoneHöhe2 = mZone.Height
                                GrundPlatzVorhanden += 1
                                mSeiten += 1
                                mZone.Seite = mSeiten
                            End If
                        Else                               '2.Seite und darauffolgende 
                            tmpMitteZoneHöhe2 = tmpMitteZoneHöhe2 + mZone.Height
                            If tmpMitteZoneHöhe2 < tmpMittehoehe1 Then
                                mZone.Seite = mSeiten
                                tmpEnd2 += 1
                            Else
                                tmpMitteZoneHöhe2 = mZone.Height
                                mSeiten += 1
                                mZone.Seite = mSeiten
                            End If
                        End If
                    Next
                    ' If zones spilled past the first page and the last page's running height plus
                    ' MitteFuss1 no longer fits the later-page capacity, one more page is added
                    ' for the closing areas.
                    If tmpEnd1 < tmpBer.Zonen.Count AndAlso tmpMitteZoneHöhe2 + tmpMitteFussHöhe > tmpMittehoehe1 Then
                        GrundPlatzVorhanden += 1
                        mSeiten += 1
                    End If
                    ' If every zone fits on the first page, a second page is still added, because
                    ' the first page ends with Fuss2 while MitteFuss1 and Fuss1 print only on the
                    ' last page.
                    If tmpEnd1 = tmpBer.Zonen.Count Then
                        tmpMitteZoneHöhe2 = 0
                        GrundPlatzVorhanden += 1
                        mSeiten += 1
                    End If
                End If

                mSeite = 0
                ' Zone Seite numbers count from 1 while mSeite counts from 0, so mSeiten becomes
                ' the last index. For two pages mSeiten is 1 and mSeite runs 0 then 1;
                ' VariableSeite = mSeite + 1 maps back to the zone numbers.
                mSeiten -= 1

            Else
                ' Single page: every Mitte1 zone gets Seite 1 so that BereichDrucken's page filter
                ' lets all of them through.
                SeiteNeu = True
                mSeiten = 1
                mSeite = 1
                VariableSeite = 1
                VariableSeiten = 1

                tmpBer = mDoc.Bereiche(drBereichsTypen.Mitte1)

                If Not (tmpBer Is Nothing) Then
                    For Each mZone In tmpBer.Zonen
                        mZone.Seite = mSeiten
                    Next
                End If
            End If
        End If


        'Alles auf einer Seite
        If SeiteNeu Then
            ' Counters are reset on every page event of this path, so page placeholders always
            ' read page 1 of 1 and the end check below stops after this page.
            mSeiten = 1
            mSeite = 1
            VariableSeite = 1
            VariableSeiten = 1
            NextTopBereich = 0

            ' The watermark is chosen in this order: preview without copy, storno without copy,
            ' storno with copy, then copy alone. A preview of a storno copy therefore gets the
            ' copy-storno text. It is drawn before the areas, so the content lies on top of it.
            If mIsVorschau And Not iKopie Then
                Wasserzeichen(e.Graphics, mVorschauText)
            ElseIf mIsStorno And Not iKopie Then
                Wasserzeichen(e.Graphics, mStornoText)
            ElseIf mIsStorno And iKopie Then
                Wasserzeichen(e.Graphics, mKopieStorno)
            ElseIf iKopie Then
                Wasserzeichen(e.Graphics, mKopieText)
            End If

            NextTopBereich = BereichDrucken(drBereichsTypen.Kopf1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
            NextTopBereich = BereichDrucken(drBereichsTypen.MitteKopf1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)

            tmpBer = mDoc.Bereiche(drBereichsTypen.Mitte1)
            If Not (tmpBer Is Nothing) Then
                ' BereichDrucken raises Mitte1's Height to the summed height of the zones it
                ' printed, so the stored height is saved here and put back afterwards for the next
                ' run.
                tmpHoehe = tmpBer.Height
                NextTopBereich = BereichDrucken(drBereichsTypen.Mitte1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                tmpBer.Height = tmpHoehe
            End If
            NextTopBereich = BereichDrucken(drBereichsTypen.MitteFuss1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
            NextTopBereich = BereichDrucken(drBereichsTypen.Fuss1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
        Else

            ' The 1-based page number and page count, used for the page placeholders and for
            ' selecting which Mitte1 zones print.
            VariableSeite = mSeite + 1
            VariableSeiten = mSeiten + 1

            If mIsVorschau And Not iKopie Then
                Wasserzeichen(e.Graphics, mVorschauText)
            ElseIf mIsStorno And Not iKopie Then
                Wasserzeichen(e.Graphics, mStornoText)
            ElseIf mIsStorno And iKopie Then
                Wasserzeichen(e.Graphics, mKopieStorno)
            ElseIf iKopie Then
                Wasserzeichen(e.Graphics, mKopieText)
            End If

            If mSeite = 0 Then  'Erste Seite
                NextTopBereich = 0
                ' First page: Kopf1 and MitteKopf1 are stacked from the top, then come the body
                ' zones marked Seite 1, then Fuss2.
                NextTopBereich = BereichDrucken(drBereichsTypen.Kopf1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                NextTopBereich = BereichDrucken(drBereichsTypen.MitteKopf1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)

                tmpBer = mDoc.Bereiche(drBereichsTypen.Mitte1)
                If Not (tmpBer Is Nothing) Then
                    ' Mitte1 is pinned directly below the headers. Mittehoehe keeps its height for
                    ' restoring it and for reuse on the middle pages.
                    tmpBer.Top = NextTopBereich
                    Mittehoehe = tmpBer.Height
                    NextTopBereich = BereichDrucken(drBereichsTypen.Mitte1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                    tmpBer.Height = Mittehoehe
                End If
                NextTopBereich = BereichDrucken(drBereichsTypen.Fuss2, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)

            Else
                If mSeite = mSeiten Then  'Letzte Seite
                    NextTopBereich = 0

                    ' Last page: Kopf2 and MitteKopf2, the remaining zones, then MitteFuss1 and
                    ' Fuss1.
                    NextTopBereich = BereichDrucken(drBereichsTypen.Kopf2, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                    NextTopBereich = BereichDrucken(drBereichsTypen.MitteKopf2, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)

                    tmpBer = mDoc.Bereiche(drBereichsTypen.Mitte1)
                    If Not (tmpBer Is Nothing) Then
                        ' tmpHoehe is 0 on this path (only the single-page path sets it, and it is
                        ' cleared after every last page). Mitte1's height therefore ends up as the
                        ' sum of just this page's zones, and MitteFuss1 follows directly below
                        ' them.
                        tmpBer.Height = tmpHoehe
                        tmpBer.Top = NextTopBereich
                        NextTopBereich = BereichDrucken(drBereichsTypen.Mitte1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                    End If

                    NextTopBereich = BereichDrucken(drBereichsTypen.MitteFuss1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                    NextTopBereich = BereichDrucken(drBereichsTypen.Fuss1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)

                Else   'Mittleren Seiten
                    ' Middle pages: Kopf2 and MitteKopf2, the zones marked with this page number,
                    ' then Fuss2.
                    NextTopBereich = 0
                    NextTopBereich = BereichDrucken(drBereichsTypen.Kopf2, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                    NextTopBereich = BereichDrucken(drBereichsTypen.MitteKopf2, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)

                    mZurücksetzen = False
                    tmpBer = mDoc.Bereiche(drBereichsTypen.Mitte1)
                    If Not (tmpBer Is Nothing) Then
                        tmpBer.Top = NextTopBereich
                        tmpBer.Height = Mittehoehe
                        NextTopBereich = BereichDrucken(drBereichsTypen.Mitte1, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                        tmpBer.Height = Mittehoehe
                    End If

                    NextTopBereich = BereichDrucken(drBereichsTypen.Fuss2, e.Graphics, clipX, clipY, clipW, clipH, NextTopBereich, VariableSeite, VariableSeiten)
                    mZurücksetzen = False
                End If
            End If
        End If

        ' More pages follow while the index is below the last one. After the last page every
        ' zone's Gedruckt flag is cleared and the counters reset, so a later preview or print of
        ' the same instance starts over.
        If mSeite < mSeiten Then
            mSeite += 1
            e.HasMorePages = True
        Else
            e.HasMorePages = False
            For Each tmpBer In mDoc.Bereiche
                For Each mZone In tmpBer.Zonen
                    mZone.Gedruckt = False
                Next
            Next
            mSeite = 0
            tmpHoehe = 0
        End If
    End Sub
    Private Sub Wasserzeichen(ByVal e As Graphics, ByVal Text As String)
        Dim tmpBrush As New SolidBrush(Color.LightCoral)
        ' The rotation is prepended and the translation appended, so the text is turned 45 degrees
        ' counter-clockwise about its own origin and then moved into the page.
        e.RotateTransform(-45, Drawing2D.MatrixOrder.Prepend)
        If Text = mKopieStorno Then
            ' The copy-storno text starts at a fifth of the page width and two thirds of the
            ' height; the others start at a quarter of the width and half the height.
            e.TranslateTransform((pdoc.DefaultPageSettings.Bounds.Width / 5), (pdoc.DefaultPageSettings.Bounds.Height / 1.5), Drawing2D.MatrixOrder.Append)
        Else
            e.TranslateTransform((pdoc.DefaultPageSettings.Bounds.Width / 4), (pdoc.DefaultPageSettings.Bounds.Height / 2), Drawing2D.MatrixOrder.Append)
        End If

        Dim tmpFont As New Font("Arial", 70, FontStyle.Bold, GraphicsUnit.Pixel)
        e.DrawString(Text, tmpFont, tmpBrush, 0, 0)
        tmpFont.Dispose()
        tmpBrush.Dispose()
        ' Resets the transform so the areas drawn afterwards are not rotated.
        e.ResetTransform()

    End Sub
    ''' <summary>
    ''' Replaces the known bracket placeholders in the object's TextReal with page values or
    ''' Cnf.UserKurzzeichen. For example, "Seite [DC020] von [DC021]" on page 2 of 3 becomes "Seite
    ''' 2 von 3", and [DC022] gives the next page number.
    ''' </summary>
    Private Function VariablenTausch(ByVal Doj As ClsDruckObject, ByVal DruckSeite As Integer, ByVal Druckseiten As Integer) As String
        Dim tmpText As String = Doj.TextReal
        Dim ncText As New System.Text.StringBuilder(tmpText, tmpText.Length)
        Dim Pos As Integer = 1
        Dim PosEnd As Integer = 0
        Dim VarStr As String = ""
        Dim VarLen As Integer
        Dim Abbruch As Boolean
        Dim VariableSeite As Integer
        Dim VariableSeiten As Integer
        Dim tmpStr As String

        VariableSeite = DruckSeite
        VariableSeiten = Druckseiten

LoopPos:
        tmpStr = ncText.ToString
        PosEnd = 0
        ' InStr positions are 1-based while StringBuilder indexes from 0, hence the Pos - 1 in the
        ' edits below. A "[" with no later "]" ends the scan.
        Pos = InStr(Pos, tmpStr, "[")
        Dim EndText As New System.Text.StringBuilder
        If Pos > 0 Then
            PosEnd = InStr(Pos + 1, tmpStr, "]")
            If PosEnd > 0 Then
                VarStr = Mid(tmpStr, Pos, PosEnd - Pos + 1)
                VarLen = Len(VarStr)
                Abbruch = False
                ' Unknown bracket tokens stay in the text and are skipped over whole.
                Select Case VarStr
                    Case "[DC020]" 'Seite berechnen
                        EndText.Append(VariableSeite.ToString)
                        Abbruch = True
                        ' Only the page placeholders raise the restore flag; the [DC010] value
                        ' does not depend on the page.
                        mZurücksetzen = True
                    Case "[DC021]" 'Seiten
                        EndText.Append(VariableSeiten.ToString)
                        Abbruch = True
                        mZurücksetzen = True
                    Case "[DC022]" 'Seite
                        EndText.Append((VariableSeite + 1).ToString)
                        Abbruch = True
                        mZurücksetzen = True
                    Case "[DC010]" 'Kurzzeichen
                        EndText.Append(Cnf.UserKurzzeichen)
                        Abbruch = True

                    Case Else
                        Abbruch = False
                End Select
                If Abbruch Then
                    ncText.Remove(Pos - 1, VarLen)
                    ncText.Insert(Pos - 1, EndText)
                    ' Scanning resumes right after the inserted text, so a replacement containing
                    ' "[" is not scanned again.
                    Pos = Pos + EndText.Length
                Else
                    Pos = Pos + VarLen
                End If
                GoTo LoopPos
            End If
        End If
        Return ncText.ToString
    End Function
    Private Function mm2Inch(ByVal mm As Integer) As Integer
        ' Millimetres to hundredths of an inch, rounded on return: 10 mm gives 39.37, which
        ' becomes 39.
        Return (mm * 1000) / 254
    End Function
    Private Function Inch2mm(ByVal Inch As Integer) As Integer
        ' Hundredths of an inch to millimetres, rounded on return: 39 gives 9.906, which becomes
        ' 10.
        Return (Inch / 1000) * 254
    End Function
    ''' <summary>
    ''' Returns an area's height in mm as the sum of its zone heights, or 0 if the document has no
    ''' such area. Along the way it resizes stretched text objects to their measured text height and
    ''' grows their zones to fit.
    ''' </summary>
    Private Function BereichBerechnen(ByVal Bereichstyp As drBereichsTypen, ByVal e As Graphics) As Integer
        Dim tmpFont As Font = Nothing
        Dim tmpBer As ClsDruckBereich = mDoc.Bereiche(Bereichstyp)
        If tmpBer Is Nothing Then
            Return 0
        End If
        Dim mZone As ClsDruckZone
        Dim BereichsHoehe As Integer = 0
        Dim mDoj As ClsDruckObject
        Dim tmpText As String
        For Each mZone In tmpBer.Zonen
            For Each mDoj In mZone.Objecte
                If mDoj.ObjectTyp = DruckObjectTypen.Text Then
                    If mDoj.Strech Then
                        tmpText = mDoj.TextReal
                        If Not tmpText = "" Then
                            Dim tmpWIdth As Integer = mm2Inch(mDoj.Width)
                            If Not (mDoj.Font Is Nothing) Then
                                Try
                                    tmpFont = mDoj.Font
                                Catch
                                    gbl_ErrorBehandelt = True
                                    tmpFont = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
                                End Try
                            End If
                            If tmpFont Is Nothing Then tmpFont = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
                            Dim tmpSTringF As New StringFormat
                            tmpSTringF.Alignment = mDoj.Ausrichtung
                            Dim tmpSize As New SizeF
                            ' The object's width limits the line length, so the measured height
                            ' includes wrapping; the result is converted from hundredths of an
                            ' inch to mm.
                            tmpSize = e.MeasureString(tmpText, tmpFont, tmpWIdth)
                            Dim tmpHeight As Integer = Inch2mm(tmpSize.Height)

                            mDoj.Height = tmpHeight
                            ' A zone only grows to contain the object's bottom edge; it never
                            ' shrinks here.
                            If mDoj.Top + tmpHeight > mZone.Height Then mZone.Height = mDoj.Top + tmpHeight
                        End If
                    End If

                End If

            Next
            BereichsHoehe = BereichsHoehe + mZone.Height
        Next

        Return BereichsHoehe
    End Function
    ''' <summary>
    ''' Draws one area into the printable box (xx, yy, ww, hh in hundredths of an inch).
    ''' NextTopBereich is the bottom of the previous area in mm relative to the printable top; the
    ''' function returns the same measure for this area, or passes the input through unchanged if
    ''' the area is missing.
    ''' </summary>
    Private Function BereichDrucken(ByVal Bereichstyp As drBereichsTypen, ByVal e As Graphics, ByVal xx As Integer, ByVal yy As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal NextTopBereich As Integer, ByVal DruckSeite As Integer, ByVal DruckSeiten As Integer) As Integer
        Dim _t As Integer
        Dim _l As Integer
        Dim _W As Integer
        Dim _h As Integer
        Dim _x As Integer     'Left auf Seite
        Dim _y As Integer     'Top auf Seite

        Dim tmpFont As Font = Nothing
        Dim tmpRect As Rectangle

        Dim xyz As Integer
        Dim tmpBer As ClsDruckBereich

        Dim aw As Integer = Inch2mm(xx)
        Dim ah As Integer = Inch2mm(yy)
        Dim aww As Integer = Inch2mm(ww)
        Dim ahh As Integer = Inch2mm(hh)
        Dim ertop As Integer = ah
        Dim erleft As Integer = aw

        Dim tmpText As String = ""
        Dim tmpcount As Integer = 0
        Dim DruckZone As Boolean = False

        tmpBer = mDoc.Bereiche(Bereichstyp)
        If tmpBer Is Nothing Then
            Return NextTopBereich
        End If

        Dim TopZoneOffSet As Integer = 0
        Dim IndexBereich As Integer

        ' Top 0 stacks the area under the previous one. A Fuss1 or Fuss2 area with a Top set is
        ' anchored to the bottom of the printable height; any other area uses its own Top. For
        ' example ertop 10 and NextTopBereich 30 give 40 for a stacked area.
        If tmpBer.Top = 0 Then
            TopZoneOffSet = ertop + NextTopBereich
        Else
            If tmpBer.BereichsTyp = drBereichsTypen.Fuss1 Or tmpBer.BereichsTyp = drBereichsTypen.Fuss2 Then
                TopZoneOffSet = ahh - tmpBer.Height + ertop
            Else
                TopZoneOffSet = tmpBer.Top + ertop
            End If
        End If
        If TopZoneOffSet < 0 Then TopZoneOffSet = 0
        Dim mZone As ClsDruckZone
        Dim IsZusatzzone As Boolean
        Dim tmpInnerOffSet As Integer = 0
        Dim mDoj As ClsDruckObject

        For xyz = 0 To tmpBer.Zonen.Count - 1
            mZone = tmpBer.Zonen(xyz)
            IsZusatzzone = mZone.IsZusatzZone
            ' Zones already marked printed (Mitte1 zones from earlier pages) are skipped, and the
            ' stacking offset restarts so this page's zones begin at the area's top.
            If mZone.Gedruckt Then
                tmpInnerOffSet = 0
                Continue For
            End If

            If tmpBer.BereichsTyp = drBereichsTypen.Mitte1 Then
                ' The loop stops at the first zone belonging to another page. This relies on the
                ' layout pass numbering the zones in ascending order.
                If Not (mZone.Seite = DruckSeite) Then Exit For
            End If
            tmpcount += 1

            aw = Inch2mm(xx)
            ah = Inch2mm(yy)
            aww = Inch2mm(ww)
            ahh = Inch2mm(hh)

            aw = mZone.Left + erleft

            If aw < 0 Then aw = 0
            ' Extra zones are stacked below the zones already drawn in this call; other zones use
            ' their own Top relative to the area.
            If IsZusatzzone Then
                ah = TopZoneOffSet + tmpInnerOffSet
            Else
                ah = mZone.Top + TopZoneOffSet
            End If
            If ah < 0 Then ah = 0
            aww = mZone.Width
            _l = aw
            _y = ah
            _x = aw
            _t = ah
            ' Positions are kept in mm and converted back to hundredths of an inch for drawing.
            tmpRect = New Rectangle(mm2Inch(aw), mm2Inch(ah), mm2Inch(aww), mm2Inch(mZone.Height))

            If Not mZone.Picture = "" Then
                If Not (mZone.NichtDrucken) Then
                    LadeBildInZone(tmpRect, mZone, e)
                End If
            Else
                ' Only zones without a picture get a background fill, and only if it is not white.
                ' NichtDrucken suppresses the picture only, not the frame or the objects.
                If mZone.BackColor.ToArgb <> Color.White.ToArgb Then
                    Dim tmpBrush As New SolidBrush(mZone.BackColor)
                    e.FillRectangle(tmpBrush, tmpRect)
                End If
            End If

            If mZone.Frame Then
                Dim tmpPen As New Drawing.Pen(Color.Black, 1)
                e.DrawRectangle(tmpPen, tmpRect)
            End If

            Dim z As Integer
            For z = 0 To mZone.Objecte.Count - 1
                mDoj = mZone.Objecte(z)
                If Not (mDoj.Text = "") Then
                    ' Placeholders are substituted into TextReal for the current page, and the
                    ' trimmed result is what gets drawn.
                    mDoj.TextReal = VariablenTausch(mDoj, DruckSeite, DruckSeiten)
                    tmpText = mDoj.TextReal.Trim
                End If

                ' An object is skipped only when its variable is empty and it is flagged not to
                ' print in that case.
                If Not (mDoj.VariableIstLeer And mDoj.NoPrintIsVarEmpty) Then
                    _x = mDoj.Left + _l
                    If _x < 0 Then _x = 0
                    _y = mDoj.Top + _t
                    If _y < 0 Then _y = 0
                    _W = mDoj.Width
                    _x = mm2Inch(_x)
                    _y = mm2Inch(_y)
                    _W = mm2Inch(_W)
                    _h = mm2Inch(mDoj.Height)

                    If mDoj.ObjectTyp = DruckObjectTypen.Bild Then
                        Dim tmpPicDatei As String = mDoj.PictureName
                        Try
                            Dim tmpImage As Image
                            Dim img As System.IO.StreamReader = Nothing
                            If tmpPicDatei.Length > 0 Then
                                If Not (IO.File.Exists(tmpPicDatei)) Then
                                    Dim DateiName As String
                                    ' If the stored path is missing, only the part from the last
                                    ' backslash onward is kept and looked up under gbl_AppPfad
                                    ' plus "Layouts". For example "C:\x\logo.png" becomes
                                    ' gbl_AppPfad + "Layouts\logo.png"; if that is missing too,
                                    ' nothing is drawn.
                                    Dim PosAntiSlash As Integer = tmpPicDatei.LastIndexOf("\")
                                    If PosAntiSlash > 0 Then
                                        DateiName = tmpPicDatei.Substring(PosAntiSlash)
                                        tmpPicDatei = gbl_AppPfad + "Layouts" + DateiName
                                        If Not (IO.File.Exists(tmpPicDatei)) Then
                                            tmpPicDatei = ""
                                        End If
                                    End If
                                End If

                            End If

                            If Not (tmpPicDatei = "") Then
                                ' A file name containing the marker yields a QR image built from
                                ' QRCode instead of a file read.
                                If tmpPicDatei.IndexOf("##QR-A4##") > -1 Then
                                    tmpImage = Fl.QRCodeCreate(QRCode)
                                Else
                                    img = New IO.StreamReader(tmpPicDatei)
                                    tmpImage = Image.FromStream(img.BaseStream)
                                End If

                                e.DrawImage(tmpImage, _x, _y, _W, _h)
                                ' Loading or drawing errors are caught and only set
                                ' gbl_ErrorBehandelt, so one bad image does not stop the page.
                                If img IsNot Nothing Then img.Close()
                            End If


                        Catch
                            gbl_ErrorBehandelt = True
                        End Try
                    ElseIf mDoj.ObjectTyp = DruckObjectTypen.Text Then
                        If Not mDoj.TextReal = "" Then
                            tmpFont = Nothing
                            If Not (mDoj.Font Is Nothing) Then
                                Try
                                    tmpFont = mDoj.Font
                                Catch
                                    gbl_ErrorBehandelt = True
                                    tmpFont = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
                                End Try
                            End If
                            If tmpFont Is Nothing Then tmpFont = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
                            Dim tmpSTringF As New StringFormat
                            tmpSTringF.Alignment = mDoj.Ausrichtung
                            Dim CurrentRectangle As New RectangleF(_x, _y, _W, _h)
                            ' Mono's printer graphics (empty clip) place text in points, ignoring the
                            ' page unit, and clip it at the scaled box: the box is given in points then.
                            If e.VisibleClipBounds.IsEmpty Then
                                CurrentRectangle = New RectangleF(_x * 0.72F, _y * 0.72F, _W * 0.72F, _h * 0.72F)
                                tmpSTringF.FormatFlags = StringFormatFlags.NoClip
                            End If
                            e.DrawString(tmpText, tmpFont, Brushes.Black, CurrentRectangle, tmpSTringF)
                        End If
                    ElseIf mDoj.ObjectTyp = DruckObjectTypen.Linie Then
                        Dim tmpPen As New Drawing.Pen(mDoj.LinienFarbe, mDoj.LinienBreite)
                        ' A line is drawn horizontally at the object's top across its width; the
                        ' object's height is not used.
                        e.DrawLine(tmpPen, _x, _y, _x + _W, _y)
                    End If
                End If

                ' Restores the raw text after a page placeholder was substituted, so the next page
                ' evaluates it again.
                If Me.mZurücksetzen Then
                    mDoj.TextReal = mDoj.Text
                    mZurücksetzen = False
                End If

            Next

            ' Mitte1 zones are marked printed so that later pages skip them.
            If Bereichstyp = drBereichsTypen.Mitte1 Then mZone.Gedruckt = True
            tmpInnerOffSet += mZone.Height
            ' The area's Height only grows, up to the summed heights of the zones drawn in this
            ' call.
            If tmpBer.Height < tmpInnerOffSet Then tmpBer.Height = tmpInnerOffSet
        Next

        ' Converts back to an offset relative to the printable top. For example, TopZoneOffSet 40,
        ' Height 20 and ertop 10 give 50, so the next stacked area starts at 10 + 50 = 60.
        NextTopBereich = TopZoneOffSet + tmpBer.Height - ertop
        Return NextTopBereich
    End Function
    ''' <summary>
    ''' Draws a zone's picture file stretched to the zone rectangle, using the same fallback lookup
    ''' under gbl_AppPfad plus "Layouts" as image objects. Any failure only sets gbl_ErrorBehandelt.
    ''' </summary>
    Private Sub LadeBildInZone(ByVal Rect As Rectangle, ByVal z As ClsDruckZone, ByVal e As Graphics)
        Dim tmpPicDatei As String = z.Picture
        Try
            If tmpPicDatei.Length > 0 Then
                If Not (IO.File.Exists(tmpPicDatei)) Then
                    Dim DateiName As String
                    Dim PosAntiSlash As Integer = tmpPicDatei.LastIndexOf("\")
                    If PosAntiSlash > 0 Then
                        DateiName = tmpPicDatei.Substring(PosAntiSlash)
                        tmpPicDatei = gbl_AppPfad + "Layouts" + DateiName
                        If Not (IO.File.Exists(tmpPicDatei)) Then
                            tmpPicDatei = ""
                        End If
                    End If
                End If
            End If

            If Not (tmpPicDatei = "") Then
                Dim tmpImage As Image = Image.FromFile(tmpPicDatei)
                e.DrawImage(tmpImage, Rect.Left, Rect.Top, Rect.Width, Rect.Height)
                ' The image is released right after drawing, since it is loaded from the file on
                ' every call.
                tmpImage.Dispose()
            End If
        Catch
            gbl_ErrorBehandelt = True
        End Try

    End Sub
#End Region
End Class
