' Redraws a planning grid whose rows are rooms and whose columns are days, and fills four strips
' aligned with it: the room column, the date header, a per-day free-room strip and an event strip.
' ZeichneRasterUndDatum snaps the matrix to whole cell sizes and creates new bitmaps and Graphics
' fields for each strip. It draws grid lines, weekend and working-date shading, room labels, date
' captions and free-room bars, then swaps the bitmaps into the picture boxes. ZeichneGastZimmer,
' FeiertageZeichnen and ZeichneEreignisse run after the bitmaps are created and before the swap,
' and the markers are reshown afterwards. The flags hz and mNeuZeichnenInArbeit block a second
' redraw while one is running.
Imports UniNum.Win32.APICalls
Imports GrMenu
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports RichTextBoxEx.RichTextBoxEx
Imports ResiGoListengen
Imports UniSort
Imports ResiGo.Barcode.MessageBoxEx

Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reentry guard for ZeichneRasterUndDatum. It is set next to mNeuZeichnenInArbeit, but it is
    ''' cleared only at the very end, so it stays set while markers and toolboxes are redrawn after
    ''' mNeuZeichnenInArbeit has already been cleared. Every early exit after it is set clears it
    ''' again.
    ''' </summary>
    Private hz As Boolean

    ''' <summary>
    ''' Rebuilds the whole grid from mStartDatum, mAnzZimmerImRaster, mAnzTageImRaster and
    ''' FirstRoomInRaster. It does nothing when minimized, before a valid start date, or while a
    ''' redraw is already in progress.
    ''' </summary>
    Private Sub ZeichneRasterUndDatum()
        If hz Then Exit Sub
        If WindowState = FormWindowState.Minimized Then Exit Sub
        If mStartDatum <= MinDatum Then Exit Sub
        If mNeuZeichnenInArbeit Then Exit Sub
        ' Both flags must be set before any early exit below, and each exit path resets them along
        ' with ResumeLayout.
        mNeuZeichnenInArbeit = True
        hz = True
        SuspendLayout()

        Dim i As Integer
        Dim AnzahlTage As Integer
        Dim WochenTag As Integer
        Dim StringTag As String
        Dim StringMonat As String
        Dim Datum As Date = mStartDatum
        Dim k As Integer
        Dim CellWidth As Integer
        Dim CellHeight As Integer
        Dim dbrush As New SolidBrush(cfgHeuteColor)
        Dim WochenendeColor As SolidBrush
        Dim WochenendeFontColor As SolidBrush
        Dim WochenendeBrush As SolidBrush
        Dim datumFont As Font
        Dim ZimmerFont As Font
        Dim baseFormat As New StringFormat
        Dim rd1 As RectangleF
        Dim rd2 As RectangleF
        Dim datumBrush As SolidBrush
        Dim FreieZimmerAnzeige As String
        Dim QuerStrich As Integer
        Dim midTop As Integer
        Dim midTopTag As Integer
        Dim midTopMonat As Integer
        Dim TextSingle As String
        Dim linePen As New Pen(Color.DarkSlateGray, 1)
        Dim tmpFrameRectangle As Rectangle
        Dim ParkIndex As Integer
        Dim dx As Integer
        Dim tmpTop As Integer
        Dim tmpDate As Date
        Dim tmpOffset As Single = 0.0
        dx = 0

        ' With no rooms there is nothing to lay out. A message is shown and SofortRaus signals the
        ' caller to leave.
        If mAnzRooms < 1 Then
            Mel.Message(27)
            mNeuZeichnenInArbeit = False
            SofortRaus = True
            hz = False
            Me.ResumeLayout()
            Exit Sub
        End If

        Dim ty As Integer
        Dim tmpZimmerNr As String
        Dim tmpZimmername As String
        Dim tmpKategorie As String
        Dim tmpMerkmal As String
        Dim tmpUnsauber As Boolean
        Dim ftop As MarkierungsMerker
        Dim br1 As SolidBrush
        Dim KategorieFont As Font
        Dim tmpZim As clsZimmer
        Dim mmk As clsMerkmal
        Dim ImageBreite As Integer
        Dim backZmrBrush As SolidBrush

        ' Markers are hidden during the redraw and shown again through ShowMarkierung at the end.
        If Not FunktionStop AndAlso MRahmen.Count > 0 Then
            For Each ftop In MRahmen
                ftop.Rahmen.Visible = False
            Next
        End If
        PicDatum.BackColor = cfgDatumColor
        picZimmer.BackColor = cfgZimmerBackColor

        With PicZimTag
            .BackColor = cfgMatrixBackColor
            .Top = 0
            .Left = picZimmer.Width + 5
            .Height = Panel.Height - 3
            .Width = Panel.Width - picZimmer.Width - 5
        End With
        ' Keeps at least 20 pixels so the cell height cannot become zero when the panel is very
        ' small.
        If PicZimTag.Height < 20 Then PicZimTag.Height = 20
        CellHeight = PicZimTag.Height
        CellWidth = PicZimTag.Width
        ' The visible row count cannot exceed the number of rooms. A day count of zero is raised
        ' to 1 so the division for RW cannot be by zero.
        If mAnzZimmerImRaster > mAnzRooms Then mAnzZimmerImRaster = mAnzRooms
        If mAnzTageImRaster = 0 Then mAnzTageImRaster = 1
        If mAnzZimmerImRaster = 0 Then
            mNeuZeichnenInArbeit = False
            SofortRaus = True
            hz = False
            Me.ResumeLayout()
            Exit Sub
        End If


        ' Integer division gives whole-pixel cells. For example, 700 pixels wide with 14 days
        ' gives RW = 50, and 430 pixels high with 20 rooms gives RH = 21. The leftover pixels are
        ' cut off below.
        RH = CellHeight \ mAnzZimmerImRaster
        RW = CellWidth \ mAnzTageImRaster
        ' With more days than pixels the cells would be zero wide, so the redraw is abandoned
        ' without setting SofortRaus.
        If RW = 0 Then
            mNeuZeichnenInArbeit = False
            hz = False
            Me.ResumeLayout()
            Exit Sub
        End If

        ' Shrinks the matrix to exactly RW times the days plus one pixel for the closing line, and
        ' RH times the rooms. In the example above that is 701 by 420.
        With PicZimTag
            .Width = RW * mAnzTageImRaster + 1
            .Height = RH * mAnzZimmerImRaster
        End With

        picZimmer.Height = PicZimTag.Height
        PnlKalender.Top = Panel.Top + PicZimTag.Height + 1
        PnlKalender.Height = ClientSize.Height - PnlKalender.Top - 1

        ' The three strips above and below are one pixel wider and start one pixel further left,
        ' so their column lines line up with the matrix.
        With PicDatum
            .Width = PicZimTag.Width + 1
            .Left = PicZimTag.Left - 1
        End With
        With PicFreieZimmer
            .Width = PicZimTag.Width + 1
            .Left = PicZimTag.Left - 1
        End With
        With PicEreignis
            .Width = PicZimTag.Width + 1
            .Left = PicZimTag.Left - 1
        End With

        CalendarNavigate1.ButtonAreaWidth = picZimmer.Width
        CalendarNavigate1.Value = mStartDatum

        ' Only the old Graphics objects are disposed here. The old bitmaps are still shown by the
        ' picture boxes and are disposed when the new ones are assigned near the end.
        If grZimTag IsNot Nothing Then grZimTag.Dispose()
        If grZimmer IsNot Nothing Then grZimmer.Dispose()
        If grDatum IsNot Nothing Then grDatum.Dispose()
        If grFreieZimmer IsNot Nothing Then grFreieZimmer.Dispose()
        If grEvent IsNot Nothing Then grEvent.Dispose()
        ' The matrix bitmap uses the unshrunk CellWidth and CellHeight, so lines and fills may run
        ' into the part that the shrunk picture box no longer shows.
        bmZimTag = New Bitmap(CellWidth, CellHeight)
        grZimTag = Graphics.FromImage(bmZimTag)
        ' A failure drawing the background image is swallowed and only recorded in
        ' gbl_ErrorBehandelt, so the grid is still drawn.
        Try
            If BackImage0 IsNot Nothing Then
                grZimTag.DrawImage(BackImage0, 0, 0, CellWidth, CellHeight)
            End If
        Catch
            gbl_ErrorBehandelt = True
        End Try

        bmZimmer = New Bitmap(picZimmer.Width, picZimmer.Height)
        grZimmer = Graphics.FromImage(bmZimmer)


        Try
            If BackImage1 IsNot Nothing Then
                grZimmer.DrawImage(BackImage1, 0, 0, picZimmer.Width, picZimmer.Height)
            End If
        Catch
            gbl_ErrorBehandelt = True
        End Try


        bmDatum = New Bitmap(PicDatum.Width, PicDatum.Height)
        grDatum = Graphics.FromImage(bmDatum)

        bmFreieZimmer = New Bitmap(PicFreieZimmer.Width, PicFreieZimmer.Height)
        grFreieZimmer = Graphics.FromImage(bmFreieZimmer)

        bmEvent = New Bitmap(PicEreignis.Width, PicEreignis.Height)
        grEvent = Graphics.FromImage(bmEvent)

        'Raster und Datum zeichnen
        Dim Top As Integer = 0
        If Not cfgHalbtag Then

            ' One vertical line per column boundary, starting at x = 0, drawn through the matrix,
            ' the date header and the free-room strip.
            For i = 0 To CellWidth Step RW

                grZimTag.DrawLine(linePen, i, Top, i, CellHeight)
                grDatum.DrawLine(linePen, i, Top, i, PicDatum.Height - 2)
                grFreieZimmer.DrawLine(linePen, i, Top, i, PicFreieZimmer.Height - 2)


            Next i
        Else
            ' In half-day mode all lines move right by half a column, so each day column is
            ' centred on a line.
            For i = RW \ 2 To CellWidth Step RW
                grZimTag.DrawLine(linePen, i, Top, i, CellHeight)
                grDatum.DrawLine(linePen, i, Top, i, PicDatum.Height - 2)
                grFreieZimmer.DrawLine(linePen, i, Top, i, PicFreieZimmer.Height - 2)
            Next


        End If


        ' Alpha 120 makes the weekend fill translucent over the background image.
        WochenendeBrush = New SolidBrush(Color.FromArgb(120, cfgWoEndColor.R, cfgWoEndColor.G, cfgWoEndColor.B))

        ' Half-day mode covers one more column, because the half-column shift leaves part of an
        ' extra day visible. The same rule is used in the date loop and in FeiertageZeichnen.
        If cfgHalbtag Then
            AnzahlTage = mAnzTageImRaster
        Else
            AnzahlTage = mAnzTageImRaster - 1
        End If

        For i = 0 To AnzahlTage

            tmpDate = GetDatumZurZelle(i)

            ' With Sunday as the first day, DatePart returns 1 for Sunday and 7 for Saturday.
            WochenTag = DatePart(DateInterval.Weekday, tmpDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            If WochenTag = 7 Or WochenTag = 1 Then ' Samstag oder sonntag
                ' Cell x is column times RW plus 2, and the fill starts one pixel after that,
                ' leaving the grid line visible. For example, column 3 with RW 50 gives midTopTag
                ' 152 and a fill from x = 151, 49 pixels wide.
                midTopTag = GetZelleZumDatum(tmpDate) * RW + 2
                If cfgHalbtag Then
                    rd1 = New RectangleF(midTopTag - RW \ 2 - 1, Top, RW - 1, PicZimTag.Height)

                Else

                    rd1 = New RectangleF(midTopTag - 1, Top, RW - 1, PicZimTag.Height)

                End If
                grZimTag.FillRectangle(WochenendeBrush, rd1)
            End If
        Next


        WochenendeBrush.Dispose()


        'thisweek markieren
        WochenendeColor = New SolidBrush(Color.FromArgb(120, cfgHeuteColor.R, cfgHeuteColor.G, cfgHeuteColor.B))

        ' Highlights the working date's column, but only when its x lies inside the matrix, so
        ' dates outside the range shown draw nothing.
        midTopTag = GetZelleZumDatum(Cnf.Arbeitsdatum) * RW + 2

        If midTopTag > 0 And midTopTag < PicZimTag.Width Then


            If cfgHalbtag Then
                rd1 = New RectangleF(midTopTag - RW \ 2 - 1, Top, RW - 1, PicZimTag.Height)

            Else

                rd1 = New RectangleF(midTopTag - 1, Top, RW - 1, PicZimTag.Height)

            End If


            grZimTag.FillRectangle(WochenendeColor, rd1)
        End If
        WochenendeBrush.Dispose()
        WochenendeColor.Dispose()



        ' arMatrix is re-dimensioned to rooms by days and starts empty on every redraw.
        ReDim arMatrix(mAnzZimmerImRaster - 1, mAnzTageImRaster - 1)

        ' tmpTop is the index into dtZim of the next room to draw. midTopTag now holds the y of
        ' the current row's top edge, and midTopMonat the left x of 0.
        tmpTop = FirstRoomInRaster
        midTopTag = 0
        midTopMonat = 0

        QuerStrich = CellWidth

        ty = 0
        ParkIndex = -1

        ReDim arZimmerImRaster(mAnzZimmerImRaster - 1)

        SchriftGroesseBestimmt = False

        'Beginn alle Zimmerdaten
        backZmrBrush = New SolidBrush(cfgZimmerSchutzigColor)

        ' The loop index i counts grid rows, not rooms. A room that spans several rows advances i
        ' inside the loop.
        For i = 0 To mAnzZimmerImRaster - 1

            midTop = picZimmer.Width - 2

            Dim hp As Integer = RH
            Dim hCount As Integer = midTopTag
            ' Horizontal separator at the top of each room, drawn in both the matrix and the room
            ' column.
            grZimTag.DrawLine(linePen, midTopMonat, midTopTag, QuerStrich, midTopTag)
            grZimmer.DrawLine(linePen, midTopMonat, midTopTag, midTop, midTopTag)

            tmpZim = dtZim(tmpTop)

            tmpZimmerNr = CStr(tmpZim.ZimmerNr)
            tmpZimmername = tmpZim.Zimmername
            tmpKategorie = tmpZim.Kategorie
            tmpMerkmal = tmpZim.Merkmal
            tmpUnsauber = tmpZim.Unsauber

            ' The value returned is treated as the number of extra rows this room needs below its
            ' first row.
            ty = ZeichneGastZimmer(midTopTag, tmpZimmerNr, ParkIndex)

            arZimmerImRaster(i) = tmpZimmerNr

            ' For example, ty = 2 with RH = 21 makes the room 63 pixels high. The next room then
            ' starts 63 pixels lower, and arZimmerImRaster gets the same room number for all three
            ' rows, so a row index still maps to its room.
            If ty > 0 Then
                midTopTag += ty * RH + RH
                hp += ty * RH
                For k = i To i + ty - 1
                    i += 1
                    arZimmerImRaster(i) = tmpZimmerNr

                Next k
            Else
                midTopTag += RH
            End If

            ' A room flagged unclean gets a fill in cfgZimmerSchutzigColor over its full height.
            ' Otherwise the transparent fill leaves the background image visible.
            If tmpUnsauber Then
                tmpUnsauber = False
                rd1 = New RectangleF(midTopMonat, hCount + 2, picZimmer.Width - 2, hp - 2)
                grZimmer.FillRectangle(backZmrBrush, rd1)
            Else 'normaler Zimmerhintergrund
                rd1 = New RectangleF(midTopMonat, hCount + 2, picZimmer.Width - 2, hp - 2)

                grZimmer.FillRectangle(Brushes.Transparent, rd1)

            End If

            'Schriftsetup und Gastnamen-Ausgabe 
            ZimmerFont = New Font(cfgZimmerFont.FontFamily, cfgZimmerFont.Size, cfgZimmerFont.Style, GraphicsUnit.Point, CType(0, Byte))



            ' Rooms spanning several rows draw their number in cfgZimmerDopFontColor, and
            ' single-row rooms in cfgZimmerFontColor. Both use a box one sort-button wide and
            ' vertically centred.
            If ty <> 0 Then
                br1 = New SolidBrush(cfgZimmerDopFontColor)

                ImageBreite = btmSortzimmer.Width
                rd1 = New RectangleF(midTopMonat, hCount + 2, ImageBreite, hp - 2)
                baseFormat.LineAlignment = StringAlignment.Center
                '==> ZIMMERnummer ausgeben
                grZimmer.DrawString(tmpZimmerNr, ZimmerFont, br1, rd1, baseFormat)

            Else
                br1 = New SolidBrush(cfgZimmerFontColor)
                ImageBreite = btmSortzimmer.Width
                rd1 = New RectangleF(midTopMonat, hCount + 2, ImageBreite, hp - 2)
                baseFormat.LineAlignment = StringAlignment.Center
                '==> ZIMMERnummer ausgeben
                grZimmer.DrawString(tmpZimmerNr, ZimmerFont, br1, rd1, baseFormat)

            End If
            'Ausgabe Zimmer Kategorie als Label ZiKa
            rd1 = New RectangleF(midTopMonat + ImageBreite, hCount + 2, ImageBreite, hp - 2)
            ' When the category box is narrower than 50 pixels, a 6 point font is used so the text
            ' still fits.
            If rd1.Width < 50 Then
                KategorieFont = New Font(cfgZimmerFont.FontFamily, 6, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            Else
                KategorieFont = New Font(cfgZimmerFont.FontFamily, cfgZimmerFont.Size, cfgDatumFont.Style, GraphicsUnit.Point, CType(0, Byte))
            End If
            grZimmer.DrawString(tmpKategorie, KategorieFont, br1, rd1, baseFormat)
            KategorieFont.Dispose()


            'Zimmerzustand und Vermerk

            If MerkmalAnzeige Then
                TextSingle = tmpMerkmal
            Else
                TextSingle = tmpZimmername
            End If

            'Ausgabe Merkmal
            ImageBreite = btmUmschaltNameMekmal.Width + btmSortmerkmal.Width
            Dim offsetx As Integer = midTopMonat + (btmSortzimmer.Width * 2)
            ' Feature icons are square, two thirds of the room height, capped at 22 pixels. For
            ' example, hp 30 gives 20, and hp 63 gives 42, which is capped to 22.
            Dim sizpic As Integer = CInt(hp / 3 * 2)
            If sizpic > 22 Then sizpic = 22
            ''STATUS PIC

            If mRoomsMerkmale.FindItem(Cnf.CID & tmpZimmerNr) = True And MerkmalAnzeige And (Cnf.Version > 0 Or Cnf.Users_ID = " ") Then


                For Each mmk In mRoomsMerkmale.FoundItem.Merkmale
                    If mmk.Picture IsNot Nothing Then
                        grZimmer.DrawImage(mmk.Picture, offsetx, hCount + 2, sizpic, sizpic)
                        offsetx += sizpic + 1
                    End If
                Next

                ' tmpTop advances by exactly one room per pass, however many rows the room took.
                tmpTop += 1

            Else
                rd1 = New RectangleF(midTopMonat + (btmSortzimmer.Width * 2), hCount + 2, ImageBreite, hp - 2)
                grZimmer.DrawString(TextSingle, ZimmerFont, br1, rd1, baseFormat)
                tmpTop += 1

            End If


            ZimmerFont.Dispose()
            br1.Dispose()

        Next
        midTop = picZimmer.Width - 2
        ' Closing separator under the last room.
        grZimTag.DrawLine(linePen, midTopMonat, midTopTag, QuerStrich, midTopTag)
        grZimmer.DrawLine(linePen, midTopMonat, midTopTag, midTop, midTopTag)

        ' Beenden von backzmrBrush

        backZmrBrush.Dispose()


        'Zimmerdaten Ende'



        'Darstellung Datumseinteilung Matrix zeichnen

        AnzahlTage = 0
        i = 0
        k = 0
        If cfgHalbtag Then
            AnzahlTage = mAnzTageImRaster
        Else
            AnzahlTage = mAnzTageImRaster - 1
        End If

        Dim startSingle As Single = 0.0
        Dim WochenendeBrushS As New SolidBrush(cfgWoEndColor)
        Dim SonntagFarbe As New SolidBrush(Color.Gainsboro)
        Dim htFreieZimmer As New SolidBrush(Color.SandyBrown)
        Dim Gradient As LinearGradientBrush = Nothing

        ' Datum starts at mStartDatum and moves one day per column, so column i shows mStartDatum
        ' plus i days.
        For i = 0 To AnzahlTage

            startSingle = (i * RW) + 1

            ' Columns narrower than 25 pixels show only the day number. Wider ones add the short
            ' weekday name.
            If RW < 25 Then
                StringTag = Format(Datum, "dd")
            Else
                StringTag = Format(Datum, "dd ddd")
            End If

            WochenTag = DatePart(DateInterval.Weekday, Datum, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
            StringMonat = MonthName(Datum.Month, True)


            If cfgHalbtag Then
                rd1 = New RectangleF(startSingle - RW \ 2 - 1, tmpOffset, RW - 1, PicDatum.Height - 2)

            Else

                rd1 = New RectangleF(startSingle, tmpOffset, RW - 1, PicDatum.Height - 2)

            End If

            If WochenTag = 7 Or WochenTag = 1 Then ' Wochenende

                ' Below 35 pixels per column, both the weekend and weekday fonts drop to 6 point.
                If RW < 35 Then
                    datumFont = New Font(cfgWoEndFont.FontFamily, 6, cfgWoEndFont.Style, GraphicsUnit.Point, CType(0, Byte))
                Else
                    datumFont = New Font(cfgWoEndFont.FontFamily, cfgWoEndFont.Size, cfgWoEndFont.Style, GraphicsUnit.Point, CType(0, Byte))
                End If

                WochenendeFontColor = New SolidBrush(cfgWoEndFontColor)
                grDatum.FillRectangle(WochenendeBrushS, rd1) 'Wochenende 
            Else

                If RW < 35 Then
                    datumFont = New Font(cfgDatumFont.FontFamily, 6, cfgDatumFont.Style, GraphicsUnit.Point, CType(0, Byte))
                Else
                    datumFont = New Font(cfgDatumFont.FontFamily, cfgDatumFont.Size, cfgDatumFont.Style, GraphicsUnit.Point, CType(0, Byte))
                End If

                WochenendeFontColor = New SolidBrush(cfgDatumFontColor)
                grDatum.FillRectangle(SonntagFarbe, rd1) 'Wochentag Farbfull!!
            End If


            ' The working date's header cell is filled last, over the weekend or weekday
            ' background.
            If Datum = Cnf.Arbeitsdatum Then grDatum.FillRectangle(dbrush, rd1) 'Hintergrund bei heutiges Datum


            'Datum und Monat zeichnen
            If cfgHalbtag Then
                ' The day text goes in the upper half of the header and the month abbreviation in
                ' the lower half. Both are centred.
                rd1 = New RectangleF(startSingle - RW \ 2 - 1, tmpOffset + 4, RW - 1, PicDatum.Height \ 2)
                rd2 = New RectangleF(startSingle - RW \ 2 - 1, tmpOffset + PicDatum.Height \ 2 - 1, RW - 1, PicDatum.Height \ 2)
            Else
                rd1 = New RectangleF(startSingle, tmpOffset + 4, RW - 1, PicDatum.Height \ 2)
                rd2 = New RectangleF(startSingle, tmpOffset + PicDatum.Height \ 2 - 1, RW - 1, PicDatum.Height \ 2)
            End If


            baseFormat.Alignment = StringAlignment.Center
            baseFormat.LineAlignment = StringAlignment.Center

            '==> Tag-datum
            grDatum.DrawString(StringTag, datumFont, WochenendeFontColor, rd1, baseFormat)
            grDatum.DrawString(StringMonat, datumFont, WochenendeFontColor, rd2, baseFormat)
            datumFont.Dispose()
            WochenendeFontColor.Dispose()


            'Array mit freien Zimmern

            datumBrush = New SolidBrush(Color.Black)

            If cfgHalbtag Then
                rd1 = New RectangleF(startSingle - RW \ 2 - 1, tmpOffset, RW - 1, PicFreieZimmer.Height - 2)
            Else
                rd1 = New RectangleF(startSingle, tmpOffset, RW - 1, PicFreieZimmer.Height - 2)
            End If

            If RW < 35 Then
                datumFont = New Font("Arial", 6, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            Else
                datumFont = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            End If

            ' resFactor starts at 0 and is passed along with the date. After the call, its value
            ' picks how the free-room cell below is filled.
            Dim resFactor As Single = 0.0 'WENN ES IST BERÜCKSICHTIGT DAS FREIER PLATZ AUCH IN PARKIERDABEI IST
            FreieZimmerAnzeige = DQ.GetBPLFreieZimmer(Datum, resFactor)

            tmpFrameRectangle.X = CInt(rd1.X) + 1
            tmpFrameRectangle.Y = CInt(tmpOffset)
            tmpFrameRectangle.Width = RW - 2
            tmpFrameRectangle.Height = PicFreieZimmer.Height

            ' At 1 or more, the cell is solid SandyBrown. A nonzero value below 1 gives a vertical
            ' fade. Zero gives GhostWhite.
            If resFactor >= 1 Then
                grFreieZimmer.FillRectangle(htFreieZimmer, tmpFrameRectangle)
            ElseIf resFactor <> 0 Then
                ' The doubled value is the blend factor at the top edge, and 1 is the factor at
                ' the bottom, where the colour is fully the strip's back colour. For example, 0.25
                ' becomes 0.5, so the top is halfway between SandyBrown and the back colour.
                resFactor *= 2
                Gradient = New LinearGradientBrush(tmpFrameRectangle, Color.SandyBrown, PicFreieZimmer.BackColor, LinearGradientMode.Vertical)
                ' A blend runs from position 0 to position 1, so it needs both ends.
                Dim factorumbruch As New Blend(2)
                factorumbruch.Factors(0) = resFactor
                factorumbruch.Factors(1) = 1
                factorumbruch.Positions(1) = 1
                Gradient.Blend = factorumbruch
                grFreieZimmer.FillRectangle(Gradient, tmpFrameRectangle)
                Gradient.Dispose()
            Else
                grFreieZimmer.FillRectangle(Brushes.GhostWhite, tmpFrameRectangle)
            End If
            '' ===>>>
            grFreieZimmer.DrawString(FreieZimmerAnzeige, datumFont, datumBrush, rd1, baseFormat)

            datumBrush.Dispose()
            datumFont.Dispose()
            Datum = Datum.AddDays(1)
        Next

        If Gradient IsNot Nothing Then Gradient.Dispose()
        If htFreieZimmer IsNot Nothing Then htFreieZimmer.Dispose()
        If WochenendeBrushS IsNot Nothing Then WochenendeBrushS.Dispose()


        ' Holidays are added only when enabled and the Windows system language is "DE".
        If cfgFeiertag And Cnf.SystemSpracheWindows = "DE" Then
            Call FeiertageZeichnen()
        End If

        ZeichneEreignisse()

        ' Each old image is disposed before the new bitmap is assigned. The picture boxes then
        ' hold the bitmaps until the next redraw replaces them.
        If Not IsNothing(PicZimTag.Image) Then PicZimTag.Image.Dispose()
        PicZimTag.Image = bmZimTag
        If Not IsNothing(picZimmer.Image) Then picZimmer.Image.Dispose()
        picZimmer.Image = bmZimmer
        If Not IsNothing(PicDatum.Image) Then PicDatum.Image.Dispose()
        PicDatum.Image = bmDatum
        If Not IsNothing(PicFreieZimmer.Image) Then PicFreieZimmer.Image.Dispose()
        PicFreieZimmer.Image = bmFreieZimmer
        If Not IsNothing(PicEreignis.Image) Then PicEreignis.Image.Dispose()
        PicEreignis.Image = bmEvent

        linePen.Dispose()
        dbrush.Dispose()

        Me.ResumeLayout()
        ' Cleared before the markers and toolbox are redrawn, while hz stays set until the end.
        mNeuZeichnenInArbeit = False


        ' Focus moves to the matrix only when the redraw was not triggered by navigation from
        ' outside.
        If PicZimTag.Visible = True And Not NavigationenVonDraussen Then PicZimTag.Focus()

        'Markierung zeichnen
        If FunktionStop = False Then
            If MRahmen.Count > 0 Then

                Dim Obj As New MarkierungsMerker
                For Each Obj In MRahmen
                    ShowMarkierung(Obj)
                Next
            End If
        End If

        'alte toolboxen ausblenden, wenn sie aktiv sind

        If ToolboxAktiv > -1 Then ZeigToolbox(ToolboxAktiv)

        hz = False


    End Sub

    ''' <summary>
    ''' Walks the same columns as the date header. For each date that FTag reports as true, it calls
    ''' ZeichneEreignis with FTag.Name, column i, length 1, and the weekend colour and font.
    ''' </summary>
    Private Sub FeiertageZeichnen()

        Dim i As Integer
        Dim Datum As Date
        Dim AnzahlTage As Integer

        If cfgHalbtag Then
            AnzahlTage = mAnzTageImRaster
        Else
            AnzahlTage = mAnzTageImRaster - 1
        End If


        For i = 0 To AnzahlTage

            ' Column i corresponds to mStartDatum plus i days, matching the header loop.
            Datum = DateAdd("d", i, mStartDatum)

            If FTag(Datum) Then
                ZeichneEreignis(FTag.Name, i, 1, False, 0, cfgWoEndColor.ToArgb, cfgWoEndFont)
            End If
        Next

    End Sub
End Class
