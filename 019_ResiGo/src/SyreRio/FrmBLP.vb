' Handles the booking-plan form's events and paints its room-by-day grid. The waiting-list button
' toggles cfgWartezimmer, reloads data and redraws. The key handler navigates or opens other
' views, and the close handler saves the changed layout. ZeichneRasterUndDatum sizes the picture
' boxes and computes the cell size RH×RW. It then draws the grid, room column, date header and
' free-room strip into new off-screen bitmaps and hands them to the controls at the end. Each
' routine returns early while its flag (jf, jg, jh) is set, and sets that flag while it works.
' Marking frames in MRahmen are hidden before a redraw and shown again afterwards.
Imports ResiGo
Imports System.Drawing.Drawing2D

Namespace Global.SyreRio
Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

#Region "Formevents"

    Private Sub BtmWarteliste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmWarteliste.Click
        ' Returns at once while FunktionStop is set or while jf is still True from a running
        ' click, so a second click cannot start a reload in the middle of one.
        If FunktionStop OrElse jf Then Exit Sub
        jf = True
        Try
        If cfgWartezimmer Then
            'Warteliste abschalten
            cfgWartezimmer = False
            ' Turning the waiting list off also resets FirstRoomInRaster, so the grid starts again
            ' from the first room row rather than an offset that may no longer exist once the
            ' waiting room is cleared.
            FirstRoomInRaster = False
            Blog.Zimmer.ClearWaitRoom()

            ' Layout is suspended around the reload and redraw so the many size and position
            ' changes in ZeichneRasterUndDatum are applied in one pass.
            Me.SuspendLayout()
            LadeAlleDaten()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        Else
            'Warteliste aktivieren
            cfgWartezimmer = True
            Me.SuspendLayout()
            LadeAlleDaten()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        End If
        Finally
            ' The Finally clears jf even when loading or drawing throws; otherwise every later
            ' click would be ignored.
            jf = False
        End Try
    End Sub

    Private Sub frmBLP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Try
            ' Layout settings are written only if mLayoutChange was set elsewhere. The Catch
            ' swallows any failure so closing the form is never blocked.
            If mLayoutChange Then
                ' Integer division gives the ratio of form width to room-column width, e.g. 1000 \
                ' 200 = 5.
                lay.BreiteZimmerspalteProzent = Width \ picZimmer.Width
                'LayoutEinstellungen übernehmen
                Dim s As String = lay.ZimmerspiegelName
                lay.AnzahlSichtbareTage = mAnzTageImRaster
                lay.Save(s)
                mLayoutChange = False
            End If
        Catch
            gbl_ErrorBehandelt = True
        End Try
    End Sub

    Private Sub frmBelegungsplan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' The jg flag keeps a key press from being processed while the previous one is still
        ' running. VernichteRubberbox runs first, so any rubber band is removed before navigation
        ' or another view starts.
        If FunktionStop Or jg Then Exit Sub
        jg = True
        VernichteRubberbox()
        ' The Ctrl+Alt combinations are tested before Ctrl+T. Plain keys fall through to the
        ' Select Case; End and Home are accepted but do nothing.
        If e.Alt And e.Control And e.KeyCode = Keys.L Then
            Mu.ViewFormControl(Me, MousePosition.X, MousePosition.Y)
        ElseIf e.Alt And e.Control And e.KeyCode = Keys.P Then
            DruckeZimmerspiegel()

        ElseIf e.Control And e.KeyCode = Keys.T Then
            ZeigeTelefonFenster(0)

        Else
            Select Case e.KeyCode
                Case Keys.End
                Case Keys.Home
                Case Keys.Left
                    Navigationen(Nav.Tag, -1, 0)
                Case Keys.Right
                    Navigationen(Nav.Tag, 1, 0)
                Case Keys.Up
                    Navigationen(Nav.Zimmer, -1, 0)
                Case Keys.Down
                    Navigationen(Nav.Zimmer, 1, 0)
                Case Keys.Escape
                    KillMarkierungen()
                Case Keys.PageUp
                    ' PageUp and PageDown move by one row less than the visible room count, so one
                    ' row stays in view. For example, 12 visible rows scroll by 11.
                    Navigationen(Nav.Zimmer, ((mAnzZimmerImRaster - 1) * -1), 0)
                Case Keys.PageDown
                    Navigationen(Nav.Zimmer, (mAnzZimmerImRaster - 1), 0)
            End Select
        End If
        jg = False
    End Sub

    Private Sub frmBelegungsplan_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        VernichteRubberbox()
    End Sub

    Private Sub frmBelegungsplan_Activated(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Gives the grid picture box the focus whenever the form is activated.
        PicZimTag.Focus()
    End Sub

    Private Sub ZeichneRasterUndDatum()
        Dim counter As Integer = 0

        ' Refuses to run while jh is set (reentry), while the form is minimized, before a start
        ' date is set, or while mNeuZeichnenInArbeit shows another redraw is already under way.
        If jh Then Exit Sub

        If WindowState = FormWindowState.Minimized Then Exit Sub

        If mStartDatum <= MinDatum Then Exit Sub

        If mNeuZeichnenInArbeit Then Exit Sub

        ' Both guards are set before any drawing. Every exit path below, including the Catch,
        ' resets them together with ResumeLayout.
        mNeuZeichnenInArbeit = True
        jh = True
        Me.SuspendLayout()
        Try

            ' counter is advanced before each stage so the Catch can report which stage failed.
            counter = 1
            Dim D As Date = mStartDatum
            Dim BstHeute As New SolidBrush(cfgHeuteColor)
            Dim staFormat As New StringFormat
            Dim RaPEn As New Pen(Color.DarkSlateGray, 1)
            Dim yStart As Integer
            Dim yPos As Single = 0
            Dim yZimmer As Integer = 0

            counter = 2

            ' With no rooms, Mel.Message(27) is shown and SofortRaus is set instead of drawing an
            ' empty grid.
            If mAnzRooms < 1 Then
                Mel.Message(27)
                Me.ResumeLayout()
                mNeuZeichnenInArbeit = False
                SofortRaus = True
                jh = False
                Exit Sub
            End If

            counter = 3
            If Not FunktionStop Then
                ' Existing marking frames are hidden before the images change. They are shown
                ' again after a successful redraw.
                If MRahmen.Count > 0 Then
                    For Each MMerker As MarkierungsMerker In MRahmen
                        MMerker.Rahmen.Visible = False
                    Next
                End If
            End If
            '---- Hintergründe
            PicDatum.BackColor = cfgDatumColor
            picZimmer.BackColor = cfgZimmerBackColor

            counter = 4
            'Grafisches 2Zellen Objekt in einer 1ZellenBreite initialisieren, weil keine Grafik zugewiesen werden kann
            With PicZimTag
                ' The grid box is placed 5 pixels right of the room column and first fills the
                ' remaining panel area. Its size is snapped to whole cells further down.
                PicZimTag.BackColor = cfgMatrixBackColor
                .Top = 0
                .Left = picZimmer.Width + 5
                .Height = Panel.Height - 3
                .Width = Panel.Width - picZimmer.Width - 5
            End With
            counter = 5
            'Größenermittlung der zu zeichnenden Grafik

            If PicZimTag.Height < 20 Then PicZimTag.Height = 20

            ' These are the unsnapped sizes. They also give the size of the grid bitmap and the
            ' end of the vertical line loop.
            Dim MHigth As Integer = PicZimTag.Height
            Dim MWidth As Integer = PicZimTag.Width


            ' The visible room and day counts are clamped so the divisions below have a positive
            ' divisor. A room count of zero still exits before dividing.
            If mAnzZimmerImRaster > mAnzRooms Then mAnzZimmerImRaster = mAnzRooms '21.01.2011
            If mAnzTageImRaster = 0 Then mAnzTageImRaster = 1

            counter = 6

            If mAnzZimmerImRaster = 0 Then
                Me.ResumeLayout()
                mNeuZeichnenInArbeit = False
                SofortRaus = True
                jh = False
                Exit Sub
            End If
            ' The cell size comes from integer division. For example, height 400 with 12 rooms
            ' gives RH = 33, and width 700 with 14 days gives RW = 50. A width narrower than the
            ' day count makes RW zero and ends the redraw.
            RH = MHigth \ mAnzZimmerImRaster
            RW = MWidth \ mAnzTageImRaster

            If RW = 0 Then
                Me.ResumeLayout()
                mNeuZeichnenInArbeit = False
                jh = False
                Exit Sub
            End If
            With PicZimTag
                counter = 7
                ' The box is snapped to whole cells, plus one pixel so the last vertical line is
                ' visible: 50 × 14 + 1 = 701 wide, 33 × 12 = 396 high. The room column and
                ' calendar panel follow that height.
                .Width = (RW * mAnzTageImRaster) + 1
                .Height = RH * mAnzZimmerImRaster
                picZimmer.Height = PicZimTag.Height
                PnlKalender.Top = Panel.Top + PicZimTag.Height + 1
                PnlKalender.Height = ClientSize.Height - PnlKalender.Top - 1

                counter = 8
                ' The date, free-room and event strips start one pixel further left and are one
                ' pixel wider than the grid, so their column lines line up with the grid's.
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
            End With
            counter = 9

            'Kalenderbreite setzen
            CalendarNavigate1.ButtonAreaWidth = picZimmer.Width

            CalendarNavigate1.Value = mStartDatum
            '-----------------------------------------------Zimmermatrix-------------------------------------------------
            BMZimTag = New Bitmap(MWidth, MHigth)
            ' Each strip gets a new bitmap and Graphics. A background image, if any, is stretched
            ' over the grid and room column. A failure there only sets gbl_ErrorBehandelt and
            ' drawing goes on without it.
            grZimTag = Graphics.FromImage(BMZimTag)
            grZimTag.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
            Try
                If Not BackImage0 Is Nothing Then grZimTag.DrawImage(BackImage0, 0, 0, MWidth, MHigth)
            Catch
                gbl_ErrorBehandelt = True
            End Try

            counter = 10
            BMZimmer = New Bitmap(picZimmer.Width, picZimmer.Height)
            grZimmer = Graphics.FromImage(BMZimmer)
            grZimmer.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit
            counter = 11
            Try
                If Not BackImage1 Is Nothing Then grZimmer.DrawImage(BackImage1, 0, 0, picZimmer.Width, picZimmer.Height)
            Catch
                gbl_ErrorBehandelt = True
            End Try

            counter = 12
            BMDatum = New Bitmap(PicDatum.Width, PicDatum.Height)
            grDatum = Graphics.FromImage(BMDatum)
            grDatum.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit

            counter = 13
            BMFreieZimmer = New Bitmap(PicFreieZimmer.Width, PicFreieZimmer.Height)
            grFreieZimmer = Graphics.FromImage(BMFreieZimmer)
            grFreieZimmer.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit

            counter = 14
            BMEvent = New Bitmap(PicEreignis.Width, PicEreignis.Height)
            grEvent = Graphics.FromImage(BMEvent)
            grEvent.TextRenderingHint = Drawing.Text.TextRenderingHint.SingleBitPerPixelGridFit

            counter = 15
            yStart = 0

            ' Full-day mode draws a line every RW pixels from x = 0. Half-day mode starts at RW \
            ' 2, so with RW = 50 the lines fall at 25, 75, 125, and so on.
            If Not cfgHalbtag Then
                counter = 16
                For i As Integer = 0 To MWidth Step RW
                    counter = 17
                    grZimTag.DrawLine(RaPEn, i, yStart, i, MHigth)
                    grDatum.DrawLine(RaPEn, i, yStart, i, PicDatum.Height - 2)
                    grFreieZimmer.DrawLine(RaPEn, i, yStart, i, PicFreieZimmer.Height - 2)
                Next
            Else
                For i As Integer = RW \ 2 To MWidth Step RW
                    counter = 18
                    grZimTag.DrawLine(RaPEn, i, yStart, i, MHigth)
                    grDatum.DrawLine(RaPEn, i, yStart, i, PicDatum.Height - 2)
                    grFreieZimmer.DrawLine(RaPEn, i, yStart, i, PicFreieZimmer.Height - 2)
                Next
            End If

            ' jetzt Wochenende hinterlegen
            counter = 19
            ' Alpha 120 makes the weekend fill translucent, so grid lines and the background image
            ' stay visible.
            Dim BStWoEnd As New SolidBrush(Color.FromArgb(120, CInt(cfgWoEndColor.R), CInt(cfgWoEndColor.G), CInt(cfgWoEndColor.B)))
            Dim zx As Integer
            Dim xStart As Integer

            Dim tag As Integer

            counter = 20
            ' Half-day mode handles one column more, because the half-cell shift leaves a partly
            ' visible column at the right edge. With 14 days, full-day mode covers columns 0 to 13
            ' and half-day mode columns 0 to 14.
            If cfgHalbtag Then
                zx = mAnzTageImRaster
            Else
                zx = mAnzTageImRaster - 1
            End If

            counter = 21
            For i As Integer = 0 To zx
                counter = 22
                Dim ZellenDatum As Date = GetDatumZurZelle(i)
                counter = 23
                ' With Sunday as the first day of the week, Weekday gives 1 for Sunday and 7 for
                ' Saturday.
                tag = DatePart(DateInterval.Weekday, ZellenDatum, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                If tag = 7 Or tag = 1 Then
                    ' For cell 3 with RW = 50, xStart is 152. The full-day fill then starts at
                    ' 151, 49 wide. The half-day fill starts half a cell earlier, at 126.
                    xStart = (GetZelleZumDatum(ZellenDatum) * RW) + 2

                    If cfgHalbtag Then
                        Dim xy As New RectangleF(xStart - (RW \ 2) - 1, 0, RW - 1, PicZimTag.Height)
                        grZimTag.FillRectangle(BStWoEnd, xy)
                    Else
                        Dim xy As New RectangleF(xStart - 1, 0, RW - 1, PicZimTag.Height)
                        grZimTag.FillRectangle(BStWoEnd, xy)
                    End If

                End If
                counter = 24
            Next i
            BStWoEnd.Dispose()
            'Heutedatum auffinden 
            counter = 25
            Dim BstHEUTE2 As New SolidBrush(Color.FromArgb(120, CInt(cfgHeuteColor.R), CInt(cfgHeuteColor.G), CInt(cfgHeuteColor.B)))
            ' Today is highlighted only when its column start lies inside the grid. A date before
            ' the visible range gives xStart ≤ 0 and is skipped.
            xStart = (GetZelleZumDatum(Cnf.Arbeitsdatum) * RW) + 2
            If xStart > 0 And xStart < PicZimTag.Width Then

                If cfgHalbtag Then
                    Dim xy As New RectangleF(xStart - (RW \ 2) - 1, 0, RW - 1, PicZimTag.Height)
                    grZimTag.FillRectangle(BstHEUTE2, xy)
                Else
                    Dim xy As New RectangleF(xStart - 1, 0, RW - 1, PicZimTag.Height)
                    grZimTag.FillRectangle(BstHEUTE2, xy)
                End If

            End If

            BStWoEnd.Dispose()
            BstHEUTE2.Dispose()

            'Zimmern auf Screen anzeigen
            counter = 26
            ' arMatrix and arZimmerImRaster are sized to the visible rows and days.
            ' arZimmerImRaster maps every drawn row, including the extra rows of a multi-row room,
            ' to its room number.
            ReDim arMatrix(mAnzZimmerImRaster - 1, mAnzTageImRaster - 1)
            ' rowcounter is the index into dtZim of the next room to draw, starting at
            ' FirstRoomInRaster. It advances by one per room, however many grid rows that room
            ' takes.
            Dim rowcounter As Integer = FirstRoomInRaster
            xStart = 0
            Dim xEnd As Integer = MWidth
            Dim S As Integer
            Dim ZG As Integer = 0
            Dim PrevAppID As Integer = -1
            Dim ZimmerNr As String = ""
            Dim Kat As String = ""
            Dim Merk As String = ""
            Dim Zimmername As String = ""
            Dim ZimmerUnsauber As Boolean

            yZimmer = 0

            ReDim arZimmerImRaster(mAnzZimmerImRaster - 1)

            SchriftGroesseBestimmt = False

            Dim BsBack As New SolidBrush(cfgZimmerSchutzigColor)

            counter = 27
            For j As Integer = 0 To mAnzZimmerImRaster - 1
                ' Zimmer zeichnen---------------------------------------------------
                counter = 28
                S = picZimmer.Width - 2
                'Zimmer zeichnen – Daten holen

                Dim T As Integer = RH
                ' ergY keeps the room's top edge, because yZimmer is advanced before the room
                ' column is filled and labelled.
                Dim ergY As Integer = yZimmer
                grZimTag.DrawLine(RaPEn, xStart, yZimmer, xEnd, yZimmer)
                grZimmer.DrawLine(RaPEn, xStart, yZimmer, S, yZimmer)

                ' If dtZim has fewer rows than the grid needs, the count and index are passed to
                ' Fl.SchreibProblemLog and the loop stops. The closing line below is still drawn.
                If dtZim.Count < (rowcounter + 1) Then
                    Fl.SchreibProblemLog("Fehler BLP ZeichneRasterUndDatum - dtZim.Count = " & dtZim.Count & " RowCounter = " & rowcounter)
                    Exit For
                End If
                With dtZim(rowcounter)
                    ZimmerNr = .ZimmerNr
                    Zimmername = .Zimmername
                    Kat = .Kategorie
                    Merk = .Merkmal
                    ZimmerUnsauber = .Unsauber
                End With

                ' ZG is the number of extra grid rows the room takes beyond its first, as returned
                ' by ZeichneGastZimmer. PrevAppID is passed along from room to room.
                ZG = ZeichneGastZimmer(yZimmer, ZimmerNr, PrevAppID)

                counter = 29
                arZimmerImRaster(j) = ZimmerNr
                counter = 30
                ' A room with ZG extra rows takes (ZG + 1) × RH pixels. The inner loop also
                ' advances j, so the outer loop skips those rows. For example, with ZG = 2 at j =
                ' 3, rows 3 to 5 get the room number and the next room starts at j = 6.
                If ZG > 0 Then
                    yZimmer += (ZG * RH) + RH
                    T += (ZG * RH)
                    For i As Integer = j To j + ZG - 1
                        j += 1
                        arZimmerImRaster(j) = ZimmerNr
                    Next
                Else
                    yZimmer += RH
                End If
                ' A room flagged Unsauber gets the cfgZimmerSchutzigColor background over its full
                ' height T. Otherwise a fully transparent fill leaves the background image as it
                ' is.
                counter = 31
                'Wenn unsauberes Zimmer dann eigene Hintergrundsfarbe zeichnen
                If ZimmerUnsauber Then
                    ZimmerUnsauber = False
                    Dim xy As New RectangleF(xStart, ergY + 2, picZimmer.Width - 2, T - 2)
                    grZimmer.FillRectangle(BsBack, xy)
                Else
                    Dim xy As New RectangleF(xStart, ergY + 2, picZimmer.Width - 2, T - 2)
                    Using BsTransparent As New SolidBrush(Color.Transparent)
                        grZimmer.FillRectangle(BsTransparent, xy)
                    End Using
                End If

                'Jetzt auch die Zimmerinhalte anzeigen 27.09.2012
                counter = 32
                Dim CommenFnt As New Drawing.Font(cfgZimmerFont.FontFamily, cfgZimmerFont.Size, cfgZimmerFont.Style, GraphicsUnit.Point, 0)
                Dim BsTextZimmer As SolidBrush

                ' Rooms spanning more than one row are labelled in cfgZimmerDopFontColor.
                If ZG <> 0 Then
                    BsTextZimmer = New SolidBrush(cfgZimmerDopFontColor)
                Else
                    BsTextZimmer = New SolidBrush(cfgZimmerFontColor)
                End If

                '---- ZimmerNr anzeigen
                counter = 33
                ' The room column follows the header buttons' widths: number, then category in the
                ' same width, then features or name from twice btmSortzimmer.Width onward.
                S = btmSortzimmer.Width
                staFormat.LineAlignment = StringAlignment.Center
                grZimmer.DrawString(ZimmerNr, CommenFnt, BsTextZimmer, _
                                     New RectangleF(xStart, ergY + 2, S, T - 2), staFormat)

                '---- Katergorie anzeigen
                counter = 34
                Dim xKat As New RectangleF(xStart + S, ergY + 2, S, T - 2)
                Dim KatFnt As Drawing.Font
                ' A category cell narrower than 50 pixels switches to a 6-point font so the text
                ' still fits.
                If xKat.Width < 50 Then
                    KatFnt = New Drawing.Font(cfgZimmerFont.FontFamily, 6, FontStyle.Regular, GraphicsUnit.Point, 0)
                Else
                    KatFnt = New Drawing.Font(cfgZimmerFont.FontFamily, cfgZimmerFont.Size, cfgDatumFont.Style, GraphicsUnit.Point, 0)
                End If
                counter = 35
                grZimmer.DrawString(Kat, KatFnt, BsTextZimmer, _
                                     xKat, staFormat)
                KatFnt.Dispose()

                'Merkmale anzeigen
                Dim Text As String
                ' MerkmalAnzeige chooses between feature images and the room name for the third
                ' column.
                If MerkmalAnzeige Then
                    Text = Merk
                Else
                    Text = Zimmername
                End If
                Dim xRahmen As RectangleF
                S = btmUmschaltNameMekmal.Width + btmSortmerkmal.Width


                'hier Merkmale darstellen
                Dim xZim As Integer = xStart + (btmSortzimmer.Width * 2)
                ' The icon size is two thirds of the room's height, rounded to an integer and
                ' capped at 22. For example, T = 33 gives 22 and T = 24 gives 16.
                Dim BildHeight As Integer = (T / 3) * 2

                If BildHeight > 22 Then BildHeight = 22

                counter = 36
                ' Feature images are drawn only when the room is found under the key Cnf.CID &
                ' ZimmerNr and features are switched on. The icons go left to right, each followed
                ' by a 1-pixel gap, and pictures that are Nothing are skipped.
                If mRoomsMerkmale.FindItem(Cnf.CID & ZimmerNr) And MerkmalAnzeige Then
                    For Each MerkmalImg As clsMerkmal In mRoomsMerkmale.FoundItem.Merkmale
                        If Not MerkmalImg.Picture Is Nothing Then
                            grZimmer.DrawImage(MerkmalImg.Picture, xZim, _
                                               ergY + 2, BildHeight, BildHeight)
                            xZim += BildHeight + 1
                        End If
                    Next
                    rowcounter += 1
                Else

                    ' Without feature images, the text is clipped to the combined width of the two
                    ' feature-header buttons.
                    xRahmen = New RectangleF(xStart + (btmSortzimmer.Width * 2), ergY + 2, S, T - 2)
                    grZimmer.DrawString(Text, CommenFnt, BsTextZimmer, _
                                         xRahmen, staFormat)
                    rowcounter += 1
                End If

                CommenFnt.Dispose()
                BsTextZimmer.Dispose()

                counter = 37
            Next j

            ' Closes the bottom of the last room row in both the grid and the room column.
            S = picZimmer.Width - 2
            grZimTag.DrawLine(RaPEn, xStart, yZimmer, xEnd, yZimmer)
            grZimmer.DrawLine(RaPEn, xStart, yZimmer, S, yZimmer)

            BsBack.Dispose()
            tag = 0

            counter = 38
            ' The header uses the same column count as the weekend fill: one more in half-day
            ' mode.
            If cfgHalbtag Then
                tag = mAnzTageImRaster
            Else
                tag = mAnzTageImRaster - 1
            End If

            'hier alle anderen Datums Brushes definieren damit nur einmal 
            Dim BSWoEnd As New SolidBrush(cfgWoEndColor)
            ' These brushes are created once for the whole header loop and disposed after it.
            Dim BsDatumG As New SolidBrush(Color.Gainsboro)
            Dim BsFrei As New SolidBrush(Color.SandyBrown)
            Dim LGrFrei As LinearGradientBrush = Nothing

            counter = 39
            For i As Integer = 0 To tag
                'Datum anzeigen
                counter = 40
                ' D starts at mStartDatum and advances one day per column, so column i shows
                ' mStartDatum + i.
                xStart = (i * RW) + 1
                Dim TagText As String
                Dim Monat As String
                Dim ir As Integer

                ' Cells narrower than 25 pixels show only the day number; wider cells add the
                ' short weekday name.
                If RW < 25 Then
                    TagText = Format(D, "dd")
                Else
                    TagText = Format(D, "dd ddd")
                End If

                ir = DatePart(DateInterval.Weekday, D, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

                Monat = MonthName(D.Month, True)

                Dim xRahmen As RectangleF
                ' In half-day mode every header rectangle is shifted left by half a cell plus one
                ' pixel, so it sits between the shifted grid lines.
                If cfgHalbtag Then
                    xRahmen = New RectangleF(xStart - (RW \ 2) - 1, yPos, RW - 1, PicDatum.Height - 2)
                Else
                    xRahmen = New RectangleF(xStart, yPos, RW - 1, PicDatum.Height - 2)
                End If


                'Falls Wochenende oder Feiertag dann Hintergrundsfarbe in die Matrix
                counter = 41
                Dim FNT As Drawing.Font
                Dim FntBrush As SolidBrush
                ' Weekend columns get the opaque weekend colour and weekend font; other days get
                ' Gainsboro and the date font. Below 35 pixels per cell the font drops to 6
                ' points.
                If ir = 7 Or ir = 1 Then
                    If RW < 35 Then
                        FNT = New Drawing.Font(cfgWoEndFont.FontFamily, 6, cfgWoEndFont.Style, GraphicsUnit.Point, 0)
                    Else
                        FNT = New Drawing.Font(cfgWoEndFont.FontFamily, cfgWoEndFont.Size, cfgWoEndFont.Style, GraphicsUnit.Point, 0)
                    End If
                    FntBrush = New SolidBrush(cfgWoEndFontColor)
                    grDatum.FillRectangle(BSWoEnd, xRahmen)
                Else

                    If RW < 35 Then
                        FNT = New Drawing.Font(cfgDatumFont.FontFamily, 6, cfgDatumFont.Style, GraphicsUnit.Point, 0)
                    Else
                        FNT = New Drawing.Font(cfgDatumFont.FontFamily, cfgDatumFont.Size, cfgDatumFont.Style, GraphicsUnit.Point, 0)
                    End If

                    FntBrush = New SolidBrush(cfgDatumFontColor)
                    grDatum.FillRectangle(BsDatumG, xRahmen)
                End If

                counter = 42
                ' The working date is painted over its cell's normal background.
                If D = Cnf.Arbeitsdatum Then
                    grDatum.FillRectangle(BstHeute, xRahmen)
                End If

                ' ZeichneDatumText
                counter = 43
                Dim xRMon As RectangleF
                ' The day text goes in the upper half, 4 pixels down, and the short month name in
                ' the lower half.
                If cfgHalbtag Then
                    xRahmen = New RectangleF(xStart - (RW \ 2) - 1, yPos + 4, RW - 1, PicDatum.Height \ 2)
                    xRMon = New RectangleF(xStart - (RW \ 2) - 1, yPos + (CInt(PicDatum.Height \ 2) - 1), RW - 1, PicDatum.Height \ 2)
                Else
                    xRahmen = New RectangleF(xStart, yPos + 4, RW - 1, PicDatum.Height \ 2)
                    xRMon = New RectangleF(xStart, yPos + (CInt(PicDatum.Height \ 2) - 1), RW - 1, PicDatum.Height \ 2)
                End If
                counter = 44
                staFormat.Alignment = StringAlignment.Center
                staFormat.LineAlignment = StringAlignment.Center
                grDatum.DrawString(TagText, FNT, FntBrush, xRahmen, staFormat)
                grDatum.DrawString(Monat, FNT, FntBrush, xRMon, staFormat)
                FNT.Dispose()
                FntBrush.Dispose()

                'FreieZimmerText
                counter = 45
                Dim Text As String
                Dim bsB As New SolidBrush(Color.Black)

                If cfgHalbtag Then
                    xRahmen = New RectangleF(xStart - (RW \ 2) - 1, yPos, RW - 1, PicFreieZimmer.Height - 2)
                Else
                    xRahmen = New RectangleF(xStart, yPos, RW - 1, PicFreieZimmer.Height - 2)
                End If

                Dim F As Drawing.Font
                If RW < 35 Then
                    F = New Drawing.Font("Arial", 6, FontStyle.Regular, GraphicsUnit.Point, 0)
                Else
                    F = New Drawing.Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point, 0)
                End If

                Dim OccupancyPercent As Single = 0
                ' The returned text is printed in the cell. OccupancyPercent, as it stands after
                ' the call, chooses the fill.
                Text = DQ.GetBPLFreieZimmer(D, OccupancyPercent)

                counter = 46
                Dim xRectA As Rectangle
                xRectA.X = xRahmen.X + 1
                xRectA.Y = yPos
                xRectA.Width = RW - 2
                xRectA.Height = PicFreieZimmer.Height

                ' A value of 1 or more gives a solid SandyBrown cell and zero gives GhostWhite.
                ' Any other value is doubled and used as the gradient's blend factor; for example,
                ' 0.3 gives a factor of 0.6.
                If OccupancyPercent >= 1 Then
                    grFreieZimmer.FillRectangle(BsFrei, xRectA)
                ElseIf OccupancyPercent <> 0 Then
                    OccupancyPercent *= 2

                    ' Only one gradient brush exists at a time: the previous cell's brush is
                    ' disposed before a new one is made, and the last one is disposed after the
                    ' loop.
                    If Not LGrFrei Is Nothing Then LGrFrei.Dispose()
                    LGrFrei = New Drawing.Drawing2D.LinearGradientBrush(xRectA, Color.SandyBrown, PicFreieZimmer.BackColor, Drawing2D.LinearGradientMode.Vertical)
                    Dim blend As New Blend
                    blend.Factors(0) = OccupancyPercent
                    LGrFrei.Blend = blend

                    grFreieZimmer.FillRectangle(LGrFrei, xRectA)
                Else
                    Using BsGhost As New SolidBrush(Color.GhostWhite)
                        grFreieZimmer.FillRectangle(BsGhost, xRectA)
                    End Using
                End If
                counter = 47
                grFreieZimmer.DrawString(Text, F, bsB, xRahmen, staFormat)
                bsB.Dispose()
                F.Dispose()

                D = D.AddDays(1)
                counter = 48
            Next i

            'Zeichne Feiertage
            If Not LGrFrei Is Nothing Then LGrFrei.Dispose()
            If Not BsFrei Is Nothing Then BsFrei.Dispose()
            If Not BSWoEnd Is Nothing Then BSWoEnd.Dispose()

            counter = 49
            ' Holidays are drawn only when cfgFeiertag is on and Cnf.SystemSpracheWindows is "DE".
            If cfgFeiertag And Cnf.SystemSpracheWindows = "DE" Then FeiertageZeichnen()

            counter = 50
            ' Runs before the bitmaps are handed to the controls.
            ZeichneEreignisse()

            counter = 51
            ' Each control's old image is disposed before the new bitmap takes its place, so the
            ' previous bitmaps are not left waiting for collection.
            If Not IsNothing(PicZimTag.Image) Then PicZimTag.Image.Dispose()
            PicZimTag.Image = BMZimTag

            If Not IsNothing(picZimmer.Image) Then picZimmer.Image.Dispose()
            picZimmer.Image = BMZimmer

            If Not IsNothing(PicDatum.Image) Then PicDatum.Image.Dispose()
            PicDatum.Image = BMDatum

            If Not IsNothing(PicFreieZimmer.Image) Then PicFreieZimmer.Image.Dispose()
            PicFreieZimmer.Image = BMFreieZimmer

            If Not IsNothing(PicEreignis.Image) Then PicEreignis.Image.Dispose()
            PicEreignis.Image = BMEvent

            counter = 52
            RaPEn.Dispose()
            BstHeute.Dispose()

        Catch ex As Exception
            ' The stage number and FirstRoomInRaster are stored in SQLStringSave and passed with
            ' the message to Fl.SchreibProblemLog.
            Dim LOG As String = "FRMBLP:" & counter.ToString & "FirstRoomInRaster:" & FirstRoomInRaster.ToString
            SQLStringSave = LOG
            Fl.SchreibProblemLog("Fehler in ZeichneRasterUndDatum - FEHLERZAHL: " & CStr(counter) & vbNewLine & ex.Message)


            Me.ResumeLayout()
            mNeuZeichnenInArbeit = False
            jh = False
            ' The guards are reset and layout resumed before rethrowing, so a later redraw can
            ' still run. The new exception's message is prefixed with the routine name.
            Throw New Exception("ZeichneRasterUndDatum" & ex.Message)
        End Try

        Me.ResumeLayout()
        mNeuZeichnenInArbeit = False
        ' Focus returns to the grid unless NavigationenVonDraussen is set.
        If PicZimTag.Visible And Not NavigationenVonDraussen Then PicZimTag.Focus()

        ' Marking frames hidden at the start are drawn again on top of the new images.
        If Not FunktionStop Then
            If MRahmen.Count > 0 Then
                Dim MMerker As New MarkierungsMerker

                For Each MMerker In MRahmen
                    ShowMarkierung(MMerker)
                Next

            End If
        End If

        If ToolboxAktiv > -1 Then ZeigToolbox(ToolboxAktiv)
        ' jh is cleared only after the markings and toolbox are shown, so a redraw they trigger
        ' returns at once instead of running inside this one.
        jh = False
    End Sub

#End Region

End Class
End Namespace
