' Renders a data set as a paginated printout that follows a list layout loaded from a layout
' string, either in a preview dialog or straight to a printer. The entry points set up a
' PrintDocument. On the first call of a job, its PrintPage handler runs a full pagination pass to
' learn the page count, clears that pass off the page and resets the block state. After that it
' draws one page per call: header, body and footer. BlockVerarbeitung walks the body recursively
' and keeps its place across pages in each block's AktuelleZeile and Bereitsgedruckt values;
' shared fields hand the current row, group and sum range to the text resolver. BlockDrucken draws
' each block and its print objects, and VariablenTausch turns placeholders such as page numbers,
' sums, counts and dates into text. The layout keeps positions in millimetres, which are converted
' to and from the hundredths of an inch used by the printing API.
Option Explicit On

Imports System.Drawing.Printing

Imports System.Globalization
Imports System.Text
Imports System.IO
Imports System.Drawing.Drawing2D
Imports clsListengeneratorLayout
Imports clsListengeneratorLayout.ClsLayoutBlock
Imports clsListengeneratorLayout.ClsLayoutPrintObjekt
Imports System.Windows.Forms.DataVisualization.Charting

Public Class ClsListPrint
	Implements IDisposable

    ''' <summary>
    ''' Declared WithEvents so that pdoc_PrintPage stays attached; each entry point assigns a new
    ''' PrintDocument here and the handler follows the new instance.
    ''' </summary>
    Private WithEvents pdoc As PrintDocument
	''' <summary>
	''' Number of pages already emitted in the current job. It is zero on the first page, which
	''' decides the header's first-page-only rule, and is reset to zero after the last page.
	''' </summary>
	Private mSeite As Integer = 0
	''' <summary>
	''' Source data; layout blocks and print objects name their tables and columns in this set.
	''' </summary>
	Private Daten As DataSet = New DataSet
	''' <summary>
	''' Layout tree of header, footer and body page blocks with nested blocks and print objects;
	''' sizes and offsets are in millimetres.
	''' </summary>
	Private mDoc As cListengeneratorLayout
	Private mDokumentID As Integer
	''' <summary>
	''' When set, BlockDrucken replaces the next processed object's TextReal with its raw Value and
	''' clears the flag, so only one object is affected.
	''' </summary>
	Private mZurücksetzen As Boolean = False
	''' <summary>
	''' Body page block, fetched again for every page and every counting pass; it is also the root
	''' that is reset after the counting pass.
	''' </summary>
	Private SeitenMitte As ClsLayoutBlock
	''' <summary>
	''' Table block whose rows are being printed; recursive BlockVerarbeitung calls overwrite it
	''' with the nested table, so callers fetch it again afterwards.
	''' </summary>
	Private BlockBericht As ClsLayoutBlock
	Private AnzahlZeilen As Integer = 0
	''' <summary>
	''' Data row index of the table row being drawn, read by VariablenTausch, DatumAufbereiten and
	''' BoxAufbereiten while AktuelleZeileBeruecksichtigen is set.
	''' </summary>
	Private AktuelleZeile As Integer = 0
	''' <summary>
	''' True only while a table row block is drawn, so fields in headers, footers and table footers
	''' read row 0 instead of the current row.
	''' </summary>
	Private AktuelleZeileBeruecksichtigen As Boolean = False
	''' <summary>
	''' Inclusive row range summed by SummeBerechnen and used by AnzahlBerechnen in table footers;
	''' both are set right before a table footer is drawn.
	''' </summary>
	Private ZeilenzaehlerStartFuerSummeUebergabe As Integer = 0
	Private ZeilenzaehlerEndeFuerSummeUebergabe As Integer = 0
	''' <summary>
	''' Group column and value in force while a row or table footer is drawn; they restrict sums and
	''' counts to one group and are cleared after each table footer.
	''' </summary>
	Private GruppierungsfeldUebergabe As String = ""
	Private GruppierungsWertUebergabe As String = ""
	''' <summary>
	''' Block most recently passed to BlockDrucken; AnzahlBerechnen inspects its type and its child
	''' tables.
	''' </summary>
	Private Blocksave As ClsLayoutBlock
	Private ChartDataTable As New DataTable
	''' <summary>
	''' Number of pages after the first, found by BerechneSeitenAnzahl; the page-number text shows
	''' this value plus one as the total.
	''' </summary>
	Private Seitenanzahl As Integer = 0
	Private AktuelleSeite As Integer = 1
	''' <summary>
	''' Limits the page-break bookkeeping in BlockVerarbeitung to once per page when nested tables
	''' break on the same page.
	''' </summary>
	Private SeiteBereitsAktualisiert As Boolean = False
	Private NextTopPosSave As Integer = 0
	''' <summary>
	''' Set by PrintPreview and PrintDirekt so that the first PrintPage call counts the pages before anything is
	''' drawn.
	''' </summary>
	Private ErsterAufruf As Boolean = False
    ''' <summary>
    ''' Text handed to Fl.QRCodeCreate for picture objects whose path contains the QR marker.
    ''' </summary>
    Public QRCode As String = ""
    ''' <summary>
    ''' Only suppresses finalization; the object releases nothing else here.
    ''' </summary>
    Friend Sub Dispose() Implements IDisposable.Dispose

        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Converts millimetres to hundredths of an inch, the unit of PrintDocument margins and of the
    ''' printer Graphics. For example, 10 mm gives 10 * 1000 / 254 = 39.37, which is rounded to 39
    ''' on return.
    ''' </summary>
    Private Function mm2Inch(ByVal mm As Integer) As Integer
        Return mm * 1000 / 254
    End Function
    ''' <summary>
    ''' Converts hundredths of an inch back to millimetres, for example 1000 gives 1000 / 1000 * 254
    ''' = 254. The floating-point result is rounded to an integer on return, so a round trip can be
    ''' off by one unit.
    ''' </summary>
    Private Function Inch2mm(ByVal Inch As Integer) As Integer
        Return Inch / 1000 * 254
    End Function
	''' <summary>
	''' Loads the layout, keeps the data set and prepares a PrintDocument with the layout's margins,
	''' so PrintPreview can be called without calling Print first.
	''' </summary>
	Friend Sub New(ByVal ds As DataSet, ByVal ListenLayout As String)
		mDoc = cListengeneratorLayout.LoadState(ListenLayout)
		Daten = ds

        ' Das Ausgabedokument erzeugen
        pdoc = New PrintDocument()

        'Ausdruck von den Einstellungen abhängig machen
        With pdoc.DefaultPageSettings
            .Margins.Top = mm2Inch(mDoc.MarginsTop)
            .Margins.Bottom = mm2Inch(mDoc.MarginsBottom)
            .Margins.Left = mm2Inch(mDoc.MarginsLeft)
            .Margins.Right = mm2Inch(mDoc.MarginsRight)
        End With
    End Sub

	''' <summary>
	''' Replaces the PrintDocument so that the named printer applies (or the default printer when
	''' the name is empty) together with the layout margins, then opens the preview. Exceptions from
	''' this setup are caught and dropped; PrintPreview reports its own errors.
	''' </summary>
	Friend Sub Print(ByVal PrinterName As String)
		Try
            ' Das Ausgabedokument erzeugen
            pdoc = New PrintDocument()
            If PrinterName <> "" Then
                pdoc.PrinterSettings.PrinterName = PrinterName
            End If

            'Ausdruck von den Einstellungen abhängig machen
            With pdoc.DefaultPageSettings
                .Margins.Top = mm2Inch(mDoc.MarginsTop)
                .Margins.Bottom = mm2Inch(mDoc.MarginsBottom)
                .Margins.Left = mm2Inch(mDoc.MarginsLeft)
                .Margins.Right = mm2Inch(mDoc.MarginsRight)
            End With
			PrintPreview()
		Catch ex As System.Exception
		End Try
	End Sub
    ''' <summary>
    ''' Prints without a preview. mSeite is reset first so the header's first-page rule starts from
    ''' page one. Any failure sets gbl_ErrorBehandelt and shows message 61 through Mel.
    ''' </summary>
    Friend Sub PrintDirekt(ByVal PrinterName As String)
        Try
            mSeite = 0

            ' Das Ausgabedokument erzeugen
            pdoc = New PrintDocument()
            If PrinterName <> "" Then
                pdoc.PrinterSettings.PrinterName = PrinterName
            End If

            'Ausdruck von den Einstellungen abhängig machen
            With pdoc.DefaultPageSettings
                .Margins.Top = mm2Inch(mDoc.MarginsTop)
                .Margins.Bottom = mm2Inch(mDoc.MarginsBottom)
                .Margins.Left = mm2Inch(mDoc.MarginsLeft)
                .Margins.Right = mm2Inch(mDoc.MarginsRight)
            End With
            ' Makes the first PrintPage call of this job run the page count before anything is
            ' drawn.
            ErsterAufruf = True
            pdoc.Print()
        Catch ex As System.Exception
            gbl_ErrorBehandelt = True

            Mel.Message(61)
        End Try
    End Sub

	''' <summary>
	''' Shows the document in a maximized, topmost ClsVorschau dialog. ErsterAufruf is set before
	''' the dialog opens so that the first page it renders runs the page count. Failures set
	''' gbl_ErrorBehandelt and show message 61.
	''' </summary>
	Friend Sub PrintPreview()
		Dim Preview As New ClsVorschau
		Try
			ErsterAufruf = True
			Preview.Document = pdoc
			Preview.TopMost = True
			Preview.WindowState = FormWindowState.Maximized
			Preview.ShowDialog()
		Catch ex As Exception
			gbl_ErrorBehandelt = True

            Mel.Message(61)
		End Try
	End Sub

	''' <summary>
	''' Draws one page per call. It derives the printable rectangle from the page bounds, hard
	''' margins and layout margins, and on the first call of a job it runs the page count. It then
	''' draws the header, the body through BlockVerarbeitung and the footer, and requests another
	''' page while the body reports that rows remain.
	''' </summary>
	Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        ' The hard margin on each side is taken as half the difference between page size and
        ' visible clip size, which treats the unprintable strip as split evenly between both
        ' edges.
        Dim hardMarginsX As Single = (e.PageBounds.Width - e.Graphics.VisibleClipBounds.Width) / 2
        Dim hardMarginsY As Single = (e.PageBounds.Height - e.Graphics.VisibleClipBounds.Height) / 2
        Dim xx As Integer
        Dim yy As Integer
        Dim ww As Integer
        Dim hh As Integer
        ' A negative difference means the clip is larger than the page, so the page bounds are
        ' used unchanged and no hard margin is subtracted.
        If hardMarginsX < 0 Or hardMarginsY < 0 Then
            With e.PageBounds
                xx = .X
                yy = .Y
                ww = .Width
                hh = .Height
            End With
            hardMarginsX = 0
            hardMarginsY = 0
        Else
            With e.Graphics.VisibleClipBounds
                xx = .X
                yy = .Y
                ww = .Width
                ' The clip origin already lies inside the hard margin, so only the height is
                ' shortened by one more hard margin.
                hh = .Height - hardMarginsY
            End With
            Inch2mm(hardMarginsX)
            Inch2mm(hardMarginsY)
        End If

        ' Layout margins are measured from the paper edge, so only the part beyond the hard margin
        ' is added. Example: a left margin of 39 and a hard margin of 13.5 move xx by CInt(25.5) =
        ' 26, and the width shrinks by the new xx.
        If pdoc.DefaultPageSettings.Margins.Left > 0 Then
            xx = xx + CInt(pdoc.DefaultPageSettings.Margins.Left - hardMarginsX)
            If xx < 0 Then
                xx = 0
            End If
            ww = ww - xx
        End If

        ' The right margin reduces the width by its part beyond the hard margin; a zero margin is
        ' skipped.
        If pdoc.DefaultPageSettings.Margins.Right > 0 Then
            ww = ww - CInt(pdoc.DefaultPageSettings.Margins.Right - hardMarginsX)
        End If

        ' The same handling as for the left margin, applied vertically.
        If pdoc.DefaultPageSettings.Margins.Top > 0 Then
            yy = yy + CInt(pdoc.DefaultPageSettings.Margins.Top - hardMarginsY)
            If yy < 0 Then
                yy = 0
            End If
            hh = hh - yy
        End If

        If pdoc.DefaultPageSettings.Margins.Bottom > 0 Then
            hh = hh - CInt(pdoc.DefaultPageSettings.Margins.Bottom - hardMarginsY)
        End If

        ' Counting pass: BerechneSeitenAnzahl lays out every page on this Graphics. Afterwards the
        ' block state must be reset and the page cleared before the real drawing starts.
        If ErsterAufruf = True Then
            BerechneSeitenAnzahl(xx, yy, ww, hh, e)
            ' Restores AktuelleZeile, AnzahlZeilen and Bereitsgedruckt on all body blocks, so
            ' printing restarts at row 0 after the counting pass.
            Zuruecksetzen(SeitenMitte, True)
            ErsterAufruf = False
            ' Erases whatever the counting pass drew on this page.
            e.Graphics.Clear(Color.White)
        End If

        Dim NextTopPos As Integer = 0

        Dim Kopf As ClsLayoutBlock
        Dim Fuss As ClsLayoutBlock
        Kopf = mDoc.GetItem(ClsLayoutBlock.eBlocktypen.Header)
        Fuss = mDoc.GetItem(ClsLayoutBlock.eBlocktypen.Footer)
        'Kopfdaten
        Dim KopfNichtNurErsteSeite As Boolean = True
        ' A header flagged for the first page only is skipped once mSeite shows that a page has
        ' already been emitted.
        If Kopf.NurErsteSeite = True And mSeite > 0 Then
            KopfNichtNurErsteSeite = False
        End If

        If KopfNichtNurErsteSeite Then
            BlockDrucken(Kopf, e.Graphics, xx, yy, ww, hh, NextTopPos)
            NextTopPos = NextTopPos + Kopf.Height
        End If


        SeitenMitte = mDoc.GetItem(ClsLayoutBlock.eBlocktypen.BodyPage)
        ' Static, so it keeps the previous call's result. False means the previous job ended and
        ' this call starts a new one, which resets the visible page number to 1 after the counting
        ' pass advanced it.
        Static NeueSeite As Boolean
        If Not NeueSeite Then
            AktuelleSeite = 1
        End If
        ' Cleared before the body pass, which sets it to True when rows remain for another page.
        NeueSeite = False


        SeiteBereitsAktualisiert = False
        ' Ausdruck des Blocks mit Fuss falls vorhanden
        BlockVerarbeitung(NextTopPos, e.Graphics, xx, yy, ww, hh, NeueSeite, Fuss, SeitenMitte, False)
        ' Once the body is finished, the row counter is cleared for the next job.
        If Not NeueSeite Then
            AnzahlZeilen = 0
        End If
        ' Drawn after the body; BlockDrucken anchors a Footer block at the bottom of the printable
        ' area, so NextTopPos does not move it.
        BlockDrucken(Fuss, e.Graphics, xx, yy, ww, hh, NextTopPos)


        ' Weitere Seiten?
        If NeueSeite Then
            ' Continues the job; the next PrintPage call resumes from the AktuelleZeile values
            ' left in the blocks.
            mSeite += 1
            e.HasMorePages = True
        Else
            ' Nein, alle Seiten gedruckt
            e.HasMorePages = False
            ' Back to zero so that the next job starts on its first page and prints the first-page
            ' header again.
            mSeite = 0
        End If

    End Sub
	''' <summary>
	''' Lays out every page in a loop with the same header, body and footer steps as pdoc_PrintPage
	''' and counts how often the body asks for another page. The body is drawn onto the given
	''' Graphics during this pass, because NichtDrucken is False, which is why the caller clears the
	''' page afterwards. A body that breaks twice leaves Seitenanzahl at 2, which is shown as a
	''' total of 3.
	''' </summary>
	Private Sub BerechneSeitenAnzahl(ByVal xx As Integer, ByVal yy As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
		Dim WeitereSeite As Boolean = True
		Dim NextTopPos As Integer = 0
		Seitenanzahl = 0
		AktuelleSeite = 1
		While WeitereSeite
			NextTopPos = 0
			Dim Kopf As ClsLayoutBlock = mDoc.GetItem(ClsLayoutBlock.eBlocktypen.Header)
			Dim Fuss As ClsLayoutBlock = mDoc.GetItem(ClsLayoutBlock.eBlocktypen.Footer)

			'Kopfdaten
			Dim KopfNichtNurErsteSeite As Boolean = True
			' Seitenanzahl serves as the page index here, so a first-page-only header is included
			' only on the first pass, matching pdoc_PrintPage.
			If Kopf.NurErsteSeite = True And Seitenanzahl > 0 Then
				KopfNichtNurErsteSeite = False
			End If
			If KopfNichtNurErsteSeite Then
				BlockDrucken(Kopf, e.Graphics, xx, yy, ww, hh, NextTopPos)
				NextTopPos = NextTopPos + Kopf.Height
			End If


			SeitenMitte = mDoc.GetItem(ClsLayoutBlock.eBlocktypen.BodyPage)
			' Reset before each page; BlockVerarbeitung sets it to True when rows are left, which
			' keeps the loop going.
			WeitereSeite = False
			SeiteBereitsAktualisiert = False
			BlockVerarbeitung(NextTopPos, e.Graphics, xx, yy, ww, hh, WeitereSeite, Fuss, SeitenMitte, False)
			If Not WeitereSeite Then
				AnzahlZeilen = 0
			End If
			BlockDrucken(Fuss, e.Graphics, xx, yy, ww, hh, NextTopPos)
			If WeitereSeite Then
				Seitenanzahl += 1
			End If
		End While

	End Sub

	''' <summary>
	''' Recursively clears the printed flag of every nested block under the given block. With
	''' MitZeile it also clears the row position and row count, so each table is re-read from row 0
	''' on its next visit.
	''' </summary>
	Private Sub Zuruecksetzen(ByVal SeitenMitte As ClsLayoutBlock, ByVal MitZeile As Boolean)
		Dim Block As ClsLayoutBlock
		For Each Block In SeitenMitte.Blocks
			Block.Bereitsgedruckt = False
			If MitZeile Then
				Block.AktuelleZeile = 0
				Block.AnzahlZeilen = 0
			End If
			If Block.Blocks.Count > 0 Then
				Zuruecksetzen(Block, MitZeile)
			End If
		Next
	End Sub


	''' <summary>
	''' Walks the children of SeitenMitte in order and prints table headers, table rows and table
	''' footers until the page is full. Blocks marked Bereitsgedruckt were finished on an earlier
	''' page and are skipped, and a table resumes at its AktuelleZeile. Nested tables are handled by
	''' calling this method again with the table as parent, passing the group column and value down.
	''' When space runs out it sets NeueSeite and returns at once, leaving the positions in the
	''' blocks; when everything fits it resets the subtree. NextTopPos is counted in millimetres
	''' from the top of the printable area.
	''' </summary>
	Private Sub BlockVerarbeitung(ByRef NextTopPos As Integer, ByVal e As Graphics, ByVal xx As Integer, ByVal yy As Integer, ByVal ww As Integer, ByVal hh As Integer, ByRef NeueSeite As Boolean, ByVal fuss As ClsLayoutBlock, ByVal SeitenMitte As ClsLayoutBlock, ByVal NichtDrucken As Boolean, Optional ByVal GruppierungsWert As String = "", Optional ByVal GruppierungsFeld As String = "")

		' Last row index reached, used as the inclusive upper bound of the table footer's sums and
		' counts.
		Dim SaveZeile As Integer = 0

        Dim BlockHeader As ClsLayoutBlock = Nothing
        For Each Block As ClsLayoutBlock In SeitenMitte.Blocks
            If Block.Bereitsgedruckt = False Then
                Dim BlockFooter As ClsLayoutBlock = SeitenMitte.GetItem(ClsLayoutBlock.eBlocktypen.TableFooter)
                Select Case Block.Blocktyp
                    Case ClsLayoutBlock.eBlocktypen.TableHeader
                        ' The header is marked as printed only after its table finishes (after the
                        ' row loop), so a table that spans pages gets its header again on each
                        ' continuation page.
                        BlockHeader = SeitenMitte.GetItem(ClsLayoutBlock.eBlocktypen.TableHeader)
                        If NichtDrucken = False Then
                            BlockDrucken(BlockHeader, e, xx, yy, ww, hh, NextTopPos)
                        End If
                        NextTopPos = NextTopPos + BlockHeader.Height

                    Case ClsLayoutBlock.eBlocktypen.Table
                        BlockBericht = SeitenMitte.GetItem(ClsLayoutBlock.eBlocktypen.Table)
                        ' A row count of zero marks a table not yet started on this pass. It is
                        ' then loaded from the named data table, or set to one so that a table
                        ' without a data source prints its row block once.
                        If BlockBericht.AnzahlZeilen = 0 Then
                            If BlockBericht.TabellenName <> "" Then
                                Dim TabellenName As String = Block.TabellenName
                                Dim Rows As DataRowCollection
                                Rows = Daten.Tables(TabellenName).Rows
                                BlockBericht.AnzahlZeilen = Rows.Count
                                BlockBericht.AktuelleZeile = 0
                            Else
                                BlockBericht.AnzahlZeilen = 1
                                BlockBericht.AktuelleZeile = 0
                            End If
                        End If
                        ' A child table with a reference column makes this table a master: that
                        ' column's value in each master row becomes the group value that the child
                        ' rows must match.
                        If BlockBericht.Blocks.Count > 0 Then
                            Dim BB As ClsLayoutBlock
                            For Each BB In BlockBericht.Blocks
                                If BB.Blocktyp = ClsLayoutBlock.eBlocktypen.Table Then
                                    If BB.ReferenzFeldFremdTabelle <> "" Then
                                        GruppierungsFeld = BB.ReferenzFeldFremdTabelle
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        For Zeile As Integer = BlockBericht.AktuelleZeile To BlockBericht.AnzahlZeilen - 1
                            Dim AusdruckOK As Boolean = True
                            SaveZeile = Zeile
                            If GruppierungsFeld <> "" Then
                                Dim aktWert As String = Daten.Tables(BlockBericht.TabellenName).Rows(Zeile)(GruppierungsFeld).ToString
                                ' With Doppelt, a row is printed only when its group value differs
                                ' from the previously printed one, so the values A, A, B print
                                ' rows 0 and 2.
                                If BlockBericht.Doppelt Then
                                    If GruppierungsWert = aktWert Then
                                        AusdruckOK = False
                                    Else
                                        GruppierungsWert = aktWert
                                    End If
                                Else
                                    ' Without Doppelt, the first value is kept (or the value
                                    ' passed down from the master row), and rows with any other
                                    ' value are skipped.
                                    If GruppierungsWert = "" Then
                                        GruppierungsWert = aktWert
                                    Else
                                        If GruppierungsWert <> aktWert Then
                                            AusdruckOK = False
                                        End If
                                    End If
                                End If
                            End If

                            If AusdruckOK Then

                                ' Publishes the row and group to the shared fields so that
                                ' placeholders in the row block read this data row and sums use
                                ' this group.
                                AktuelleZeileBeruecksichtigen = True

                                AktuelleZeile = Zeile
                                GruppierungsfeldUebergabe = GruppierungsFeld
                                GruppierungsWertUebergabe = GruppierungsWert

                                If NichtDrucken = False Then
                                    BlockDrucken(BlockBericht, e, xx, yy, ww, hh, NextTopPos)
                                End If
                                AktuelleZeileBeruecksichtigen = False

                                NextTopPos = NextTopPos + BlockBericht.Height

                                If BlockBericht.Blocks.Count > 0 Then
									' Prints the child table's rows for this master row; the
									' recursive call shares NextTopPos and NeueSeite with this
									' level.
									BlockVerarbeitung(NextTopPos, e, xx, yy, ww, hh, NeueSeite, fuss, BlockBericht, NichtDrucken, GruppierungsWert, GruppierungsFeld)
                                    If NeueSeite Then
                                        ' The child ran out of space, so this master row becomes
                                        ' the resume point. On the next page it is printed again,
                                        ' followed by the child rows that are still pending.
                                        Block.AktuelleZeile = Zeile
                                        GruppierungsFeld = ""
                                        GruppierungsWert = ""
                                        Exit Sub
                                    Else
                                        ' The recursive call left the child table in BlockBericht,
                                        ' so the table for this level is fetched again before its
                                        ' height is used.
                                        BlockBericht = SeitenMitte.GetItem(ClsLayoutBlock.eBlocktypen.Table)
                                    End If
                                End If

                                Block.AktuelleZeile = Zeile
                                SaveZeile = Zeile
                                '*** Testen ob noch platz ist
                                If NextTopPos + BlockBericht.Height + fuss.Height + BlockFooter.Height > Inch2mm(hh) Then
                                    ' The last row never triggers a break, so the table footer
                                    ' follows it even when it overflows.
                                    If Zeile < BlockBericht.AnzahlZeilen - 1 Then
                                        ' The next page resumes at the following row, since this
                                        ' one has already been drawn.
                                        Block.AktuelleZeile += 1
                                        ' Only the first break on a page moves SaveZeile and, in a
                                        ' count-only pass, Seitenanzahl; nested levels that break
                                        ' on the same page do not count again.
                                        If Not SeiteBereitsAktualisiert Then
                                            SaveZeile += 1
                                            ' Nur für Zahlenfenster
                                            If NichtDrucken Then
                                                Seitenanzahl += 1
                                            End If

											SeiteBereitsAktualisiert = True
										End If
                                        NeueSeite = True
                                        Exit Sub
                                    End If
                                End If
                            Else
                                ' A duplicate row skipped by Doppelt still advances the footer's
                                ' row bound past it.
                                If BlockBericht.Doppelt And Zeile < BlockBericht.AnzahlZeilen - 1 Then
                                    SaveZeile += 1
                                End If
                            End If
                        Next
                        ' Reached only when all rows fit, so the header and the table are marked
                        ' done and are not printed again on later pages.
                        If BlockHeader IsNot Nothing Then BlockHeader.Bereitsgedruckt = True
						BlockBericht.Bereitsgedruckt = True
						GruppierungsFeld = ""
                        GruppierungsWert = ""

                    Case ClsLayoutBlock.eBlocktypen.TableFooter
                        ' Sums and counts cover rows 0 up to the last row index reached; a table
                        ' that ended at row 9 yields rows 0 to 9.
                        ZeilenzaehlerStartFuerSummeUebergabe = 0
                        ZeilenzaehlerEndeFuerSummeUebergabe = SaveZeile
                        If NichtDrucken = False Then
                            BlockDrucken(BlockFooter, e, xx, yy, ww, hh, NextTopPos)
                        End If
                        ' Cleared after the footer is drawn, so later placeholders are not
                        ' restricted to the last group.
                        GruppierungsfeldUebergabe = ""
                        GruppierungsWertUebergabe = ""
                        Block.Bereitsgedruckt = True
                        NextTopPos = NextTopPos + BlockFooter.Height

                End Select
            End If
        Next
        ' A complete run leaves no pending rows, so the subtree is reset; for a child table this
        ' means it starts at row 0 again under the next master row.
        If NeueSeite = False Then
            AnzahlZeilen = 0
            Zuruecksetzen(SeitenMitte, True)
        End If

	End Sub

	''' <summary>
	''' Draws one block NextTopBereich millimetres below the top of the printable area, or at the
	''' bottom edge for a Footer block, and then draws its print objects. The printable rectangle
	''' arrives in hundredths of an inch, is converted to millimetres for placement and converted
	''' back for drawing. A block of height zero draws nothing.
	''' </summary>
	Private Sub BlockDrucken(ByVal Block As ClsLayoutBlock, ByVal e As Graphics, ByVal xx As Integer, ByVal yy As Integer, ByVal ww As Integer, ByVal hh As Integer, ByVal NextTopBereich As Integer)
		Dim Seitenspalte As Integer = NextTopBereich
		Dim Fonty As Font = Nothing
        Dim mA As Rectangle
        Dim aktXmm As Integer = Inch2mm(xx)
        Dim aktYmm As Integer = Inch2mm(yy)
        Dim aktWmm As Integer = Inch2mm(ww)
        Dim aktHmm As Integer = Inch2mm(hh)
        Dim Vergleich As Integer = aktYmm
        Dim aktXmmV As Integer = aktXmm
        Dim BlockInhalt As String = ""

        If Block.Height = 0 Then
            Exit Sub
        End If


        If Block.Blocktyp = ClsLayoutBlock.eBlocktypen.Footer Then 'Fuss holen
            ' Example: with a printable height of 254 mm, a top edge at 13 mm and a footer 20 mm
            ' high, the footer starts at 254 - 20 + 13 = 247 mm.
            Seitenspalte = aktHmm - Block.Height + Vergleich
        Else
            Seitenspalte += Vergleich
        End If
        If Seitenspalte < 0 Then
            Seitenspalte = 0
        End If

        aktXmm = aktXmmV
        If aktXmm < 0 Then
            aktXmm = 0
        End If

        aktYmm = Seitenspalte
        If aktYmm < 0 Then
            aktYmm = 0
        End If

        ' The block rectangle in Graphics units, spanning the full printable width and the block's
        ' height.
        mA = New Rectangle(mm2Inch(aktXmm), mm2Inch(aktYmm), mm2Inch(aktWmm), mm2Inch(Block.Height))

        ' A background picture takes precedence over the back color, and a white back color needs
        ' no fill.
        If Block.Picture <> "" Then
            LadeBildInZone(mA, Block, e)
        Else
            If Block.BackColor.ToArgb <> Color.White.ToArgb Then
                Dim bd As SolidBrush = New SolidBrush(Block.BackColor)
                e.FillRectangle(bd, mA)
            End If
        End If

        'Rahmen?
        If Block.Frame Then
            Dim myPen As Pen = New Pen(Color.Black, 1)
            e.DrawRectangle(myPen, mA)
        End If


        ' Remembered for AnzahlBerechnen, which uses this block's type to decide how to count.
        Blocksave = Block
        For Each Doj As ClsLayoutPrintObjekt In Block.PrintObjekte
            ' Placeholders are resolved at draw time, so page numbers, sums and row values reflect
            ' the current state. An object with an empty Value keeps its previous TextReal, and
            ' BlockInhalt keeps the last resolved text.
            If Doj.Value <> "" Then
                Doj.TextReal = VariablenTausch(Doj)
                BlockInhalt = Doj.TextReal.Trim
            End If
            ' Objects flagged to be suppressed when their variable is empty are skipped.
            If Not (Doj.VariableIstLeer = True And Doj.Nichtdrucken = True) Then

                ' Object offsets are in millimetres relative to the block and are clamped at the
                ' page edge.
                Dim sp As Integer = mA.X + mm2Inch(Doj.Left)

                If sp < 0 Then sp = 0
                Dim Kopfzeile As Integer = mA.Y + mm2Inch(Doj.Top)

                If Kopfzeile < 0 Then Kopfzeile = 0

                Dim bb As Integer = mm2Inch(Doj.Width)
                Dim h4 As Integer = mm2Inch(Doj.Height)

                If Doj.DruckObjectTyp = ClsLayoutPrintObjekt.DruckObjectTypen.Bild Then 'Bild

                        Dim strpict As String = Doj.Value

                        Try
                            If strpict.Length > 0 Then
                                ' If the stored path does not exist, the part from the last
                                ' backslash onward is tried. That part keeps the leading backslash
                                ' and so refers to the root of the current drive; if it is missing
                                ' too, the picture is dropped. Exceptions while loading or drawing
                                ' are swallowed.
                                If IO.File.Exists(strpict) = False Then
                                    Dim PosBackSlash As Integer = strpict.LastIndexOf("\")
                                    If PosBackSlash > 0 Then
                                        strpict = strpict.Substring(PosBackSlash)
                                        If IO.File.Exists(strpict) = False Then
                                            strpict = ""
                                        End If
                                    End If
                                End If
                            End If

							If strpict <> "" Then
                            Dim BildImage As Image
                            ' The marker in the path selects an image built from the QRCode field
                            ' by Fl.QRCodeCreate instead of the file. The marker is checked only
                            ' after the path has passed the existence checks above.
                            If strpict.IndexOf("##QR-A4##") > -1 Then
                                BildImage = Fl.QRCodeCreate(QRCode)
                            Else
                                BildImage = Fl.BildAusDatei(strpict)
							End If

							e.DrawImage(BildImage, sp, Kopfzeile, bb, h4)
							End If
						Catch
						End Try


				ElseIf Doj.DruckObjectTyp = ClsLayoutPrintObjekt.DruckObjectTypen.Text Or Doj.DruckObjectTyp = ClsLayoutPrintObjekt.DruckObjectTypen.Platzhalter Then 'Textbaustein

                    ' Text and placeholder objects draw BlockInhalt, the trimmed resolved text.
                    If Doj.TextReal <> "" Then
                            If Doj.FontName <> "" Then
                                If Fonty IsNot Nothing Then Fonty.Dispose()
                                Try
                                    ' An unknown font or style makes the constructor throw, which
                                    ' falls back to Arial 10 pt. An object without a font name
                                    ' reuses the previous object's font.
                                    Fonty = New Font(Doj.FontName, Doj.FontSize, Doj.FontStyle, GraphicsUnit.Point, CType(0, Byte))
                                Catch
                                    Fonty = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                                End Try
                            End If
                            If Fonty Is Nothing Then
								Fonty = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
							End If

							Dim sf As New System.Drawing.StringFormat
							Dim Ausrichtung As Integer = 0
							' Layout alignment 1 maps to StringAlignment.Far and 2 maps to Center;
							' any other value draws with Near.
							If Doj.TextAlign = 1 Then
								Ausrichtung = 2
							ElseIf Doj.TextAlign = 2 Then
								Ausrichtung = 1
							End If
							sf.Alignment = CType(Ausrichtung, System.Drawing.StringAlignment)

                        Dim r As New RectangleF(sp, Kopfzeile, bb, h4)
                        Dim drawBrush As New SolidBrush(Doj.ForeColor)

							e.DrawString(BlockInhalt, Fonty, drawBrush, r, sf)
							drawBrush.Dispose()
							sf.Dispose()
                        End If

                ElseIf Doj.DruckObjectTyp = ClsLayoutPrintObjekt.DruckObjectTypen.Linie Then 'Linien
                    Dim p As New Pen(Doj.Linienfarbe, CType(Doj.LinienBreite, Single))
                        ' Drawn as a horizontal line at the object's top edge across its width;
                        ' the object's height is not used.
                        e.DrawLine(p, sp, Kopfzeile, sp + bb, Kopfzeile)
                        p.Dispose()
				ElseIf Doj.DruckObjectTyp = ClsLayoutPrintObjekt.DruckObjectTypen.Chart Then 'Charts
                    ' The chart is rendered off-screen, saved as a bitmap file in the working
                    ' directory, read back, drawn into the object's rectangle, and the file is
                    ' then deleted. Any failure skips the chart, and the control is disposed in
                    ' every case.
                    Dim Grafik As New DataVisualization.Charting.Chart()
                    Try
                        With Grafik
                            .BackColor = Color.Beige
                            .Visible = True

                                Dim ChartArea1 As New ChartArea
                                Grafik.ChartAreas.Add(ChartArea1)

                                Dim s As Series

                                Grafik.ChartAreas("ChartArea1").Area3DStyle.Enable3D = Doj.DreiDChart

                                Grafik.Series.Clear()

                                Grafik.Palette = ChartColorPalette.Pastel

                                s = New Series
                                ' With a third field, DataBindCrossTable creates one series per
                                ' distinct value of that field and uses the other two fields as X
                                ' and Y; otherwise a single series is bound.
                                If Doj.Feldname3 <> "" Then
                                    Grafik.DataBindCrossTable(Daten.Tables(Doj.Tabelle).DefaultView, Doj.Feldname3, Doj.Feldname, Doj.Feldname2, "")
                                Else
                                    s.Points.DataBind(Daten.Tables(Doj.Tabelle).DefaultView, Doj.Feldname, Doj.Feldname2, "")
                                    Grafik.Series.Add(s)
                                End If

                                Grafik.Titles.Clear()
                                If Doj.Titel <> "" Then
                                    Grafik.Titles.Add("Titel")
                                    Grafik.Titles(0).Text = Mu.TransText(Doj.Titel)
                                End If
                                Grafik.Legends.Clear()
                                If Doj.Legend = True Then
                                    Grafik.Legends.Add("Legende")
                                End If
                                ' Overrides the Pastel palette set above.
                                Grafik.Palette = ChartColorPalette.EarthTones

                                ' Each ChartTyp name maps to the series chart type of the same
                                ' name; an unlisted name leaves the library's default type.
                                For Each ser As Series In Grafik.Series
                                    Select Case Doj.ChartTyp
                                        Case "Area"
                                            ser.ChartType = SeriesChartType.Area
                                        Case "Bar"
                                            ser.ChartType = SeriesChartType.Bar
                                        Case "BoxPlot"
                                            ser.ChartType = SeriesChartType.BoxPlot
                                        Case "Bubble"
                                            ser.ChartType = SeriesChartType.Bubble
                                        Case "Candlestick"
                                            ser.ChartType = SeriesChartType.Candlestick
                                        Case "Column"
                                            ser.ChartType = SeriesChartType.Column
                                        Case "Doughnut"
                                            ser.ChartType = SeriesChartType.Doughnut
                                        Case "ErrorBar"
                                            ser.ChartType = SeriesChartType.ErrorBar
                                        Case "FastLine"
                                            ser.ChartType = SeriesChartType.FastLine
                                        Case "FastPoint"
                                            ser.ChartType = SeriesChartType.FastPoint
                                        Case "Funnel"
                                            ser.ChartType = SeriesChartType.Funnel
                                        Case "Kagi"
                                            ser.ChartType = SeriesChartType.Kagi
                                        Case "Line"
                                            ser.ChartType = SeriesChartType.Line
                                        Case "Pie"
                                            ser.ChartType = SeriesChartType.Pie
                                        Case "Point"
                                            ser.ChartType = SeriesChartType.Point
                                        Case "PointAndFigure"
                                            ser.ChartType = SeriesChartType.PointAndFigure
                                        Case "Polar"
                                            ser.ChartType = SeriesChartType.Polar
                                        Case "Pyramid"
                                            ser.ChartType = SeriesChartType.Pyramid
                                        Case "Radar"
                                            ser.ChartType = SeriesChartType.Radar
                                        Case "Range"
                                            ser.ChartType = SeriesChartType.Range
                                        Case "RangeBar"
                                            ser.ChartType = SeriesChartType.RangeBar
                                        Case "RangeColumn"
                                            ser.ChartType = SeriesChartType.RangeColumn
                                        Case "Renko"
                                            ser.ChartType = SeriesChartType.Renko
                                        Case "Spline"
                                            ser.ChartType = SeriesChartType.Spline
                                        Case "SplineArea"
                                            ser.ChartType = SeriesChartType.SplineArea
                                        Case "SplineRange"
                                            ser.ChartType = SeriesChartType.SplineRange
                                        Case "StackedArea"
                                            ser.ChartType = SeriesChartType.StackedArea
                                        Case "StackedArea100"
                                            ser.ChartType = SeriesChartType.StackedArea100
                                        Case "StackedBar"
                                            ser.ChartType = SeriesChartType.StackedBar
                                        Case "StackedBar100"
                                            ser.ChartType = SeriesChartType.StackedBar100
                                        Case "StackedColumn"
                                            ser.ChartType = SeriesChartType.StackedColumn
                                        Case "StackedColumn100"
                                            ser.ChartType = SeriesChartType.StackedColumn100
                                        Case "Stepline"
                                            ser.ChartType = SeriesChartType.StepLine
                                        Case "Stock"
                                            ser.ChartType = SeriesChartType.Stock
                                        Case "ThreeLineBreak"
                                            ser.ChartType = SeriesChartType.ThreeLineBreak
                                    End Select
                                Next
                            End With

                            For Each ser As Series In Grafik.Series
                                ' Labels show percentages with two decimals when WerteInProzent is
                                ' set, and legend entries show the X value and percentage when
                                ' WertundProzent is set.
                                ser("PieLabelStyle") = Doj.Beschriftung
                                If Doj.WerteInProzent = True Then
                                    ser.Label = "#PERCENT{P2}"
                                Else
                                    ser.Label = ""
                                End If
                                If Doj.WertundProzent = True Then
                                    ser.LegendText = "#VALX (#PERCENT)"
                                Else
                                    ser.LegendText = ""
                                End If
                            Next

                            Grafik.Height = h4
                            Grafik.Width = bb
                            Grafik.AntiAliasing = DataVisualization.Charting.AntiAliasingStyles.All
                            Grafik.TextAntiAliasingQuality = DataVisualization.Charting.TextAntiAliasingQuality.High

                            Grafik.SaveImage("Test.bmp", DataVisualization.Charting.ChartImageFormat.Bmp)


                            Dim mStreamReader As StreamReader = New StreamReader("Test.bmp")

                            Dim fromStream As Image = Image.FromStream(mStreamReader.BaseStream)

                            e.DrawImage(fromStream, sp, Kopfzeile, bb, h4)

                            fromStream.Dispose()
                            mStreamReader.Close()

                            IO.File.Delete("Test.bmp")
                    Catch
                    Finally
                        Grafik.Dispose()
                    End Try
                End If
            End If

            ' Only one object per flag setting is restored, because the flag is cleared right
            ' after use.
            If mZurücksetzen Then
                Doj.TextReal = Doj.Value
                mZurücksetzen = False
            End If
        Next
        If Fonty IsNot Nothing Then Fonty.Dispose()

    End Sub

    Private Function VariablenTausch(ByVal Doj As ClsLayoutPrintObjekt) As String
        Dim Vtext As String
        Dim Ausgabe As String = ""
        Try
            ' Chart objects return a fixed text and do no data lookup.
            If (Doj.ChartTyp <> "") Then
                Ausgabe = "Platzhalter"
                VariablenTausch = Ausgabe
                Exit Function
            End If

            If Doj.Value.Length >= 6 AndAlso Doj.Value.Substring(0, 6) = "@seite" Then
                ' Example: on the first page of a three-page job (Seitenanzahl 2), this yields the
                ' Mu.TransText results for "Seite" and "von" around 1 and 3. The counter advances
                ' on every use, so one page-number object per page keeps the numbers in step.
                Ausgabe = Mu.TransText("Seite") & " " & AktuelleSeite & " " & Mu.TransText("von") & " " & Seitenanzahl + 1
                AktuelleSeite += 1
                VariablenTausch = Ausgabe
                Exit Function
            End If

            ' Without a field name or data type, the Value is fixed text: "@druckdatum" prints the
            ' current date, a "##" prefix prints the rest as it is (so "##Total" gives "Total"),
            ' and anything else goes through Mu.TransText.
            If Doj.Feldname = "" Or Doj.DatenTyp = "" Then
                Dim aa As String

                If Doj.Value.Length >= 11 Then
                    If Doj.Value.Substring(0, 11) = "@druckdatum" Then
                        Ausgabe = DatumAufbereiten(Doj, True)
                        VariablenTausch = Ausgabe
                        Exit Function
                    ElseIf Doj.Value.Length > 2 Then
                        aa = Doj.Value.Substring(0, 2)
                        If aa = "##" Then
                            Ausgabe = Doj.Value.Substring(2)
                        Else
                            Ausgabe = Mu.TransText(Doj.Value)
                        End If
                    Else
                        Ausgabe = Mu.TransText(Doj.Value)
                    End If
                ElseIf Doj.Value.Length > 2 Then
                    aa = Doj.Value.Substring(0, 2)
                    If aa = "##" Then
                        Ausgabe = Doj.Value.Substring(2)
                    Else
                        Ausgabe = Mu.TransText(Doj.Value)
                    End If
                Else
                    Ausgabe = Mu.TransText(Doj.Value)
                End If
                VariablenTausch = Ausgabe
                Exit Function
            End If
            If Doj.Value.Length >= 4 AndAlso Doj.Value.Substring(0, 4) = "@sum" Then
                ' A String-typed sum shows the current group value instead of a total.
                If Doj.DatenTyp = "String" Then
                    Ausgabe = GruppierungsWertUebergabe
                    VariablenTausch = Ausgabe
                    Exit Function
                End If
                Dim GesamtSumme As Double = CType(SummeBerechnen(Doj), Double)
                Try
                    Select Case Doj.Zahlenformat
                        Case 0 'Ganze Zahl
                            Ausgabe = Format(GesamtSumme, "0")
                        Case 1  'Währung
                            Ausgabe = FormatCurrency(GesamtSumme)
                        Case 2  'Nachkommastellen
                            Ausgabe = Format(GesamtSumme, "0.00")
                        Case 3  'Prozent
                            ' Divided by 100 because the % format multiplies by 100: a sum of 12.5
                            ' prints as "12.50 %".
                            Ausgabe = Format(GesamtSumme / 100, "0.00 %")
                    End Select
                Catch
                End Try

                VariablenTausch = Ausgabe
                Exit Function
            End If
            If Doj.Value.Length >= 4 AndAlso Doj.Value.Substring(0, 4) = "@anz" Then
                ' Counts are shown as plain numbers unless format 1 requests currency.
                Ausgabe = AnzahlBerechnen()
                If Doj.Zahlenformat = 1 Then
                    Ausgabe = FormatCurrency(Ausgabe)
                End If

                VariablenTausch = Ausgabe
                Exit Function
            End If
            If Doj.Value.Length >= 4 AndAlso Doj.Value.Substring(0, 4) = "@Box" Then
                Ausgabe = BoxAufbereiten(Doj)
                VariablenTausch = Ausgabe
                Exit Function
            End If
            If Doj.Value.Length >= 12 AndAlso Doj.Value.Substring(0, 12) = "@FormatDatum" Then
                Ausgabe = DatumAufbereiten(Doj, False)
                VariablenTausch = Ausgabe
                Exit Function
            End If
            '*** Aktuelle Zeile ?
            Dim RowIndex As Integer = 0
            ' Outside a table row, the field is read from row 0.
            If AktuelleZeileBeruecksichtigen Then
                RowIndex = AktuelleZeile
            End If
            Vtext = Daten.Tables(Doj.Tabelle).Rows(RowIndex)(Doj.Feldname).ToString
            Ausgabe = Vtext
            ' StellenAb drops that many leading characters when the value is longer than that:
            ' "ABC123" with 3 gives "123".
            If Doj.StellenAb > 0 And Vtext.Length > Doj.StellenAb Then
                Ausgabe = Vtext.Substring(Doj.StellenAb)
            End If
            ' Boolean columns become the Mu.TransText results for "Ja" and "Nein".
            If Ausgabe = "True" Then
                Ausgabe = Mu.TransText("Ja")
            ElseIf Ausgabe = "False" Then
                Ausgabe = Mu.TransText("Nein")
            End If
            Try
                ' Numeric text is reformatted with the same four formats as sums; any other
                ' Zahlenformat value leaves the text unchanged.
                If IsNumeric(Ausgabe) Then
                    Select Case Doj.Zahlenformat
                        Case 0 'Ganze Zahl
                            Ausgabe = Format(CType(Ausgabe, Double), "0")
                        Case 1  'Währung
                            Ausgabe = FormatCurrency(Ausgabe)
                        Case 2  'Nachkommastellen
                            Ausgabe = Format(CType(Ausgabe, Double), "0.00")
                        Case 3  'Prozent
                            Ausgabe = Format(CType(Ausgabe, Double) / 100, "0.00 %")
                    End Select
                End If
            Catch
            End Try
        Catch
        End Try
        VariablenTausch = Ausgabe
    End Function

    ''' <summary>
    ''' Adds up the numeric values of Doj.Feldname over the inclusive row range set before the table
    ''' footer. When a group is set, only rows whose group column matches the current group value
    ''' are counted, and non-numeric cells are always skipped. Example: the values 5, x, 7, 2 with
    ''' the range 0 to 2 give 12.
    ''' </summary>
    Private Function SummeBerechnen(ByVal Doj As ClsLayoutPrintObjekt) As Decimal
        SummeBerechnen = 0
        Dim Tabelle As System.Data.DataTable
        Tabelle = Daten.Tables(Doj.Tabelle)
        For Zeile As Integer = ZeilenzaehlerStartFuerSummeUebergabe To ZeilenzaehlerEndeFuerSummeUebergabe
            Dim aktZeile As DataRow = Tabelle.Rows(Zeile)
            Dim Wert As String = aktZeile(Doj.Feldname).ToString

            If GruppierungsfeldUebergabe <> "" Then
                Dim AktGruppeInTabelle As String = aktZeile(GruppierungsfeldUebergabe).ToString
                If AktGruppeInTabelle = GruppierungsWertUebergabe Then
                    If IsNumeric(Wert) Then
                        SummeBerechnen += CType(Wert, Decimal)
                    End If
                End If
            Else
                If IsNumeric(Wert) Then
                    SummeBerechnen += CType(Wert, Decimal)
                End If
            End If
        Next
    End Function

    Private Function AnzahlBerechnen() As Integer
        Dim BerichtsTable As String = ""
        Dim GruppierungsFeldTable As String = ""
        Dim Block As ClsLayoutBlock
        Dim Anzahl As Integer
        Dim Tabelle As System.Data.DataTable
        If Blocksave.Blocktyp = ClsLayoutBlock.eBlocktypen.Table Or Blocksave.Blocktyp = ClsLayoutBlock.eBlocktypen.BodyPage Then
            If Blocksave.Blocks.Count > 0 Then
                For Each Block In Blocksave.Blocks
                    If Block.Blocktyp = ClsLayoutBlock.eBlocktypen.Table Then
                        BerichtsTable = Block.ReferenzFeldFremdTabelle
                        GruppierungsFeldTable = Block.TabellenName
                    End If
                Next
            End If
        Else 'In Summenzeile muss das Gesamtarray durchgegangen werden.
            ' A range of 0 to 9 gives 10.
            Return ZeilenzaehlerEndeFuerSummeUebergabe + 1
        End If

        Anzahl = 0
        Tabelle = Daten.Tables(GruppierungsFeldTable)
        For Zeile As Integer = 0 To Tabelle.Rows.Count - 1
            Dim TabellenWert As String = Tabelle.Rows(Zeile)(BerichtsTable).ToString
            If TabellenWert = GruppierungsWertUebergabe Then
                Anzahl += 1
            End If
        Next
        AnzahlBerechnen = Anzahl

    End Function
    ''' <summary>
    ''' Formats a date according to Datumsformat, taken from the current row's field or, when
    ''' TagesDatumNehmen is set, from the current time. An unparsable value or an unknown format
    ''' yields an empty string.
    ''' </summary>
    Private Function DatumAufbereiten(ByVal Doj As ClsLayoutPrintObjekt, ByVal TagesDatumNehmen As Boolean) As String
        Dim datTe As Date
        Dim Ausgabe As String = ""
        '*** Aktuelle Zeile ?
        Dim RowIndex As Integer = 0
        If AktuelleZeileBeruecksichtigen Then
            RowIndex = AktuelleZeile
        End If
        Try
            If TagesDatumNehmen = False Then
                datTe = CDate(Daten.Tables(Doj.Tabelle).Rows(RowIndex)(Doj.Feldname).ToString)
            Else
                datTe = Now()
            End If
            Select Case Doj.Datumsformat
                Case 0 '02.07.2008
                    ' Assigning a Date to a String in VB omits a midnight time, so only the date
                    ' is shown.
                    Ausgabe = datTe.Date
                Case 1 '02.07.2008 15:31:06
                    Ausgabe = datTe.ToString
                Case 2 '15:31:06
                    Ausgabe = datTe.TimeOfDay.ToString
                Case 3 'Mittwoch, 2. Juli 2008
                    Dim myCI As CultureInfo = New CultureInfo(Application.CurrentCulture.Name)
                    Dim mydfi As DateTimeFormatInfo = myCI.DateTimeFormat
                    Dim t As System.Text.StringBuilder = New System.Text.StringBuilder(100)
                    ' German cultures put the day before the month; all other cultures use the
                    ' order weekday, month day, year.
                    If Application.CurrentCulture.Name.Substring(0, 2) = "de" Then
                        With t
                            .Append(mydfi.GetDayName(datTe.DayOfWeek))
                            .Append(", ")
                            .Append(datTe.Day.ToString)
                            .Append(". ")
                            .Append(mydfi.GetMonthName(datTe.Month))
                            .Append(" ")
                            .Append(datTe.Year.ToString)
                        End With
                    Else
                        With t
                            .Append(mydfi.GetDayName(datTe.DayOfWeek))
                            .Append(", ")
                            .Append(mydfi.GetMonthName(datTe.Month))
                            .Append(" ")
                            .Append(datTe.Day.ToString)
                            .Append(", ")
                            .Append(datTe.Year.ToString)
                        End With
                    End If

                    Ausgabe = t.ToString.Trim
                Case 4 'Mittwoch
                    Dim myCI As CultureInfo = New CultureInfo(Application.CurrentCulture.Name)
                    Dim mydfi As DateTimeFormatInfo = myCI.DateTimeFormat

                    Ausgabe = mydfi.GetDayName(datTe.DayOfWeek)
                Case 5 'Mi
                    Dim myCI As CultureInfo = New CultureInfo(Application.CurrentCulture.Name)
                    Dim mydfi As DateTimeFormatInfo = myCI.DateTimeFormat

                    ' Day abbreviations have two letters for "de" and "es" and three for all
                    ' others.
                    If Application.CurrentCulture.Name.Substring(0, 2) = "de" Then
                        Ausgabe = mydfi.GetDayName(datTe.DayOfWeek).Substring(0, 2)
                    ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "es" Then
                        Ausgabe = mydfi.GetDayName(datTe.DayOfWeek).Substring(0, 2)
                    ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "pt" Then
                        Ausgabe = mydfi.GetDayName(datTe.DayOfWeek).Substring(0, 3)

                    ElseIf Application.CurrentCulture.Name.Substring(0, 2) = "it" Then
                        Ausgabe = mydfi.GetDayName(datTe.DayOfWeek).Substring(0, 3)
                    Else
                        Ausgabe = mydfi.GetDayName(datTe.DayOfWeek).Substring(0, 3)
                    End If
            End Select

        Catch ex As Exception
        End Try
        DatumAufbereiten = Ausgabe
    End Function
    ''' <summary>
    ''' Joins the current row's values for the semicolon-separated field names, each followed by a
    ''' space, and leaves out empty ones: the fields A;B;C with the values x, empty and z give "x z
    ''' ".
    ''' </summary>
    Private Function BoxAufbereiten(ByVal Doj As ClsLayoutPrintObjekt) As String
        Dim Ausgabe As String = ""
        '*** Aktuelle Zeile ?
        Dim RowIndex As Integer = 0
        If AktuelleZeileBeruecksichtigen Then
            RowIndex = AktuelleZeile
        End If
        Dim aktZeile As DataRow = Daten.Tables(Doj.Tabelle).Rows(RowIndex)
        Dim FelderNamen As String() = Doj.Feldname.Split(";")
        For Each Feldname As String In FelderNamen
            Dim FelderInhalt As String = aktZeile(Feldname).ToString
            If FelderInhalt <> "" Then
                Ausgabe = Ausgabe & FelderInhalt & " "
            End If
        Next

        BoxAufbereiten = Ausgabe
    End Function

	''' <summary>
	''' Draws the block's background picture scaled to the block rectangle, using the same path
	''' fallback as picture objects; errors while loading or drawing are swallowed.
	''' </summary>
	Private Sub LadeBildInZone(ByVal Rect As Rectangle, ByVal Block As ClsLayoutBlock, ByVal e As Graphics)

		Dim strpict As String = Block.Picture
		Try
			If strpict.Length > 0 Then
				If IO.File.Exists(strpict) = False Then
					' Falls back to the text from the last backslash onward, leading backslash
					' included.
					Dim PosBackSlash As Integer = strpict.LastIndexOf("\")
					If PosBackSlash > 0 Then
						strpict = strpict.Substring(PosBackSlash)
                        If IO.File.Exists(strpict) = False Then
                            strpict = ""
                        End If
					End If
				End If
			End If

			If strpict <> "" Then
				Dim fromStream As Image = Fl.BildAusDatei(strpict)

				e.DrawImage(fromStream, Rect.Left, Rect.Top, Rect.Width, Rect.Height)
			End If
		Catch
		End Try

	End Sub

End Class
