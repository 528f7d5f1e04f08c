' Draws one booking as a bar in the room/day grid, and places marking frames over that grid.
' ZeichneGastZeilen first finds a row for the booking in the occupancy matrix arMatrix and copies
' the per-day values from arMxHelp into it. It then loads the guest through DQ into the shared
' GInfo and paints the bar, status symbols and caption onto grZimTag, using the colours and fonts
' held in the cfg fields. ShowMarkierung and CreateResMarkierung turn grid rows and day columns
' into screen positions with RW, RH and PicZimTag.PointToScreen, and position FrmBLPCursor frames
' there. CreateResMarkierung stores one marker per selected room row in MRahmen and then either
' starts a reservation directly or shows a toolbox.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Newtonsoft.Json
Imports ResiGo.MRS
Imports ResiGo.MRS.FrmMakeSearchString

Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

    'vom Formstart aus Config gelesen und gültig bis nächsten  Formstart

    Private mAnzTageImRaster As Integer
    ''' <summary>
    ''' First visible day of the grid; together with mAnzTageImRaster it bounds the date range that
    ''' ShowMarkierung treats as visible.
    ''' </summary>
    Private mStartDatum As Date
    ''' <summary>
    ''' Bar end style: 0 draws a plain rectangle, 1 and 2 draw angled ends that differ on the
    ''' arrival side, and 3 draws rounded ends; any value above 0 switches to path drawing.
    ''' </summary>
    Private cgfPfeile As Integer
    ''' <summary>
    ''' When set, the caption shows the orderer before the info line; when clear, the caption of a
    ''' non-blocking booking holds only the person count.
    ''' </summary>
    Private cgfMitBesteller As Boolean
    ''' <summary>
    ''' When set, a booking stays in its given row even if cells there are taken, instead of being
    ''' pushed to a free row below.
    ''' </summary>
    Private cfgDoppelAnzeigen As Boolean

    ''' <summary>
    ''' Fill colours per guest state; VColor derives the darker lower end of the gradient from each
    ''' of them.
    ''' </summary>
    Private cfgResColor As Color
    Private cfgInHausColor As Color
    Private cfgAbgereistColor As Color
    Private cfgNoShowColor As Color
    Private cfgOptionColor As Color

    ''' <summary>
    ''' Caption text colours per guest state, paired with the fonts below in the last Select Case of
    ''' ZeichneGastZeilen.
    ''' </summary>
    Private cfgFontResColor As Color
    Private cfgFontInHausColor As Color
    Private cfgFontAbgereistColor As Color
    Private cfgFontNoShowColor As Color
    Private cfgFontOptionColor As Color

    Private cfgFontRes As Font
    Private cfgFontInHaus As Font
    Private cfgFontAbgereist As Font
    Private cfgFontNoShow As Font
    Private cfgFontOption As Font

    ''' <summary>
    ''' Width of one day column in pixels; horizontal positions and bar widths are multiples of it.
    ''' </summary>
    Private RW As Integer
    ''' <summary>
    ''' Height of one grid row in pixels; it also sizes the status symbols (half of it) and the
    ''' rounded bar ends.
    ''' </summary>
    Private RH As Integer
    ''' <summary>
    ''' Grid row that ShowMarkierung uses for the vertical position of a frame.
    ''' </summary>
    Private mFocusPosY As Integer
    ''' <summary>
    ''' Surface on which all bars, symbols and captions are painted.
    ''' </summary>
    Private grZimTag As Graphics

    ''' <summary>
    ''' Guest lookup; GetGast returns the guest and GastGefunden tells whether that lookup found
    ''' one.
    ''' </summary>
    Private DQ As New ZimmerspiegelDatenQuelle
    ''' <summary>
    ''' Drag extent of the rubber band; Width and Height can be negative when dragging left or up,
    ''' and CreateResMarkierung normalises them.
    ''' </summary>
    Private rubbersize As Size
    ''' <summary>
    ''' Drag start point in PicZimTag coordinates; CreateResMarkierung adds the control's screen
    ''' offset to it.
    ''' </summary>
    Private rubberpos_orig As Point
    ''' <summary>
    ''' Shared per-bar state that ZeichneGastZeilen refills for each booking before it chooses
    ''' colours, symbols and the frame.
    ''' </summary>
    Private GInfo As GuestInfo

    ''' <summary>
    ''' Occupancy matrix indexed as (row, day column); a GastID above 0 marks a taken cell, and this
    ''' drives the row search.
    ''' </summary>
    Private arMatrix(,) As MxCell
    ''' <summary>
    ''' Per-day values of the booking being drawn, read from index 0 upward, one entry for each day
    ''' of the bar.
    ''' </summary>
    Private arMxHelp() As MxCell

    ''' <summary>
    ''' Markers created from rubber-band rows, stored as MarkierungsMerker values.
    ''' </summary>
    Private MRahmen As ArrayList

    ''' <summary>
    ''' Tragbaren array unterer Dimension in eine Datenzeile eintragen
    ''' </summary>
    ''' <param name="StartX">X Koordinate</param>
    ''' <param name="StartY">Y Koordinate</param>
    ''' <param name="Anztage">Oberer Index des Datenarray</param>
    ''' <param name="AkGID">GastID</param>
    ''' <returns>
    ''' -1  keine gültige Reservierungsnummer gefunden -->> meldet das Ende eines tragbaren Arrays
    ''' n   die aktuelle Matrixzeile
    ''' </returns>
    ''' <remarks>ar = Arraykeller für mehrteilige Reservierungen</remarks>
    Private Function ZeichneGastZeilen(ByVal StartX As Integer,
                                       ByVal StartY As Integer,
                                       ByVal Anztage As Integer,
                                       ByVal AkGID As Integer,
                                       ByRef MatrixZeile As Integer,
                                       ByVal MatrixSpalte As Integer) As Integer
        ' ar is a local copy; the row found by the search is not written back to MatrixZeile, so
        ' the caller learns it only from the returned number of rows moved.
        Dim ar As Integer = MatrixZeile
        Dim ac As Integer = MatrixSpalte
        ' Last day column covered; with MatrixSpalte 5 and Anztage 3 the bar spans columns 5 to 7.
        Dim SpTo As Integer = ac + Anztage - 1
        Dim RV, r, z, ja, nein, ClipBereichR, HelpIdx, Ergebnis, lx As Integer
        Dim ja1, ja2, VipZ, WunschMgr As Boolean
        Dim i As Integer
        Dim txt As String
        Dim Kn As String
        Dim Bes As String
        Dim Akt As Boolean

        Dim TextF1 As System.Text.StringBuilder
        Dim TextF2 As System.Text.StringBuilder
        Dim Ga As ClsGäste

        Dim Rmain As Rectangle
        Dim nR As Rectangle
        Dim br As SolidBrush
        Dim lbr As Drawing2D.LinearGradientBrush
        Dim hbr As Drawing2D.HatchBrush
        Dim pen As Pen
        Dim f As Font
        Dim sx, jy As Single
        Dim mSymbole As String
        Dim nX, nY As Integer
        Dim iSymbol As Integer
        Dim aRect As RectangleF
        Dim sFormat As StringFormat
        Dim arPos As Integer

        ' Without double display, a booking that meets any occupied cell in its days moves one
        ' matrix row down and one row height (RH) lower, and the search repeats until a free row
        ' is found. ClipBereichR counts these moves. Moving stops at the matrix's upper bound; a
        ' clash there returns -1 and draws nothing.
        If cfgDoppelAnzeigen = False Then
            Do
                For r = ac To SpTo ' Until GastIn
                    Akt = True 'darf aktiv weitersuchen
                    If arMatrix(ar, r).GastID > 0 Then
                        If ar + 1 <= arMatrix.GetUpperBound(0) Then
                            ClipBereichR = ClipBereichR + 1
                            ar = ar + 1
                            StartY = StartY + RH
                            Akt = False 'nicht mehr weitersuchen!
                            Exit For
                        Else
                            Ergebnis = -1
                            GoTo GoHome
                        End If
                    End If
                Next
            Loop Until Akt
        Else
            ' With double display the row never moves; a clash only sets the result to -1, and the
            ' matrix fill and drawing below still go over the taken cells.
            For r = ac To SpTo ' Until GastIn
                Akt = True 'darf aktiv weitersuchen
                If arMatrix(ar, r).GastID > 0 Then
                    ClipBereichR = -1
                    Exit For
                End If
            Next

        End If

        'arMatrix Datenspiegel aufbauen
        For RV = ac To SpTo
            ' Only the row is bounds-checked; the columns ac to SpTo must lie inside the matrix,
            ' and arMxHelp must hold at least Anztage entries.
            If ar <= arMatrix.GetUpperBound(0) Then
                With arMatrix(ar, RV)
                    'Vorbelegungen
                    .GastID = AkGID
                    .Gn = arMxHelp(HelpIdx).Gn
                    .Kv = arMxHelp(HelpIdx).Kv
                    .AnreisStatus = arMxHelp(HelpIdx).AnreisStatus
                    .AbreisStatus = arMxHelp(HelpIdx).AbreisStatus
                    .AnzPersonen = arMxHelp(HelpIdx).AnzPersonen

                    ' A single day with an arrival or departure status, a Gn value or a Kv value
                    ' sets the matching flag for the whole bar; these flags later choose the end
                    ' shapes and symbols.
                    With arMxHelp(HelpIdx)
                        If .AbreisStatus Then ja2 = True
                        If .AnreisStatus Then ja1 = True
                        If .Gn > 0 Then WunschMgr = True
                        If .Kv > 0 Then VipZ = True

                    End With
                    HelpIdx = HelpIdx + 1
                End With

            Else
                Ergebnis = -1
                GoTo GoHome

            End If

        Next

        ' The person count in the caption comes from the first day only.
        z = arMxHelp(0).AnzPersonen
        txt = ""
        Kn = ""
        Bes = ""

        TextF1 = New Text.StringBuilder(128)
        TextF2 = New Text.StringBuilder(128)
        Ga = DQ.GetGast(AkGID)
        ' Only these five flags are cleared for each bar; Zustand, FrameColor and the saldo flags
        ' are set only when the guest is found, so otherwise they keep the previous bar's values.
        With GInfo
            .Optionen = False
            .Verankert = False
            .Bemerkung = False
            .Gesperrt = False
            .Geburtstag = False
        End With
        ' Departure is tested first, so a departed guest is never shown as in-house or no-show; an
        ' arrival before the working date without check-in is NowShow, a check-in otherwise means
        ' ImHaus, and everything else is Reserviert.
        If DQ.GastGefunden Then
            'Zustandssymbole verteilen
            If Ga.Abgereist Then
                GInfo.Zustand = GZustand.Abgereist
            ElseIf Ga.Anreise < Cnf.Arbeitsdatum And Not Ga.Eingecheckt Then
                GInfo.Zustand = GZustand.NowShow
            ElseIf Ga.Eingecheckt Then
                GInfo.Zustand = GZustand.ImHaus
            Else
                GInfo.Zustand = GZustand.Reserviert
            End If

            GInfo.SaldoFirma = False
            GInfo.SaldoGast = False

            ' Open balances are flagged only for departed guests; the flags later pick a red or
            ' gold frame and add symbols.
            If GInfo.Zustand = GZustand.Abgereist Then
                If Ga.Saldo <> 0 Then GInfo.SaldoGast = True
                If Ga.SaldoFirma <> 0 Then GInfo.SaldoFirma = True
            End If

            'Textzusammenstellung

            If Ga.Optionsdatum > MinDatum Then GInfo.Optionen = True

            If Ga.Geburtstag Then
                GInfo.Geburtstag = True
            End If
            GInfo.Verankert = Ga.Verankert

            If Ga.Bemerkung <> "" Then GInfo.Bemerkung = True

            ' Blocking records show the short name and info line, and that text is used alone,
            ' without the person count.
            If Ga.GastArt = Gastarten.Sperre Then 'Sperrungssätze natürlich bevorzugt
                GInfo.Gesperrt = True
                TextF1.Append(Ga.Kurzname & " ")
                TextF1.Append(Ga.Infozeile)
            End If

            With GInfo
                .FrameColor = 0
                ' FrameColor holds an ARGB integer; 0 means no frame colour of its own and leads
                ' to the white default below.
                .FrameColor = Ga.Rahmenfarbe

            End With

            If GInfo.Gesperrt Then
                TextF2.Append(TextF1)

            Else
                Kn = Ga.Kurzname
                txt = Ga.Infozeile
                ' An empty info line falls back to the short name.
                If txt = "" Then txt = Kn
                If cgfMitBesteller Then
                    Bes = Ga.KurznameBesteller
                    With TextF1
                        ' When the orderer differs from the guest, the caption reads "orderer /
                        ' info"; otherwise "* " takes the orderer's place.
                        If Bes <> Kn Then
                            .Append(Bes)
                            .Append(" / ")
                            .Append(txt)
                        Else
                            .Append("* ")
                            .Append(txt)
                        End If
                    End With
                End If
                ' Example: 2 persons and a differing orderer give "2 orderer / info".
                With TextF2
                    .Append(z)
                    .Append(" ")
                    .Append(TextF1)
                End With
            End If
        End If

        pen = New Pen(Color.Black, 1)

        If cgfPfeile > 0 Then
            Dim gp As New Drawing2D.GraphicsPath
            Dim FrameCol As Color
            Dim aw As Integer
            ' Frame priority: an open guest balance gives red, then an open company balance gives
            ' gold, then the guest's own frame colour drawn 2 px wide, else white.
            If GInfo.SaldoGast Then
                FrameCol = Color.Red
                aw = 1
            ElseIf GInfo.SaldoFirma Then
                FrameCol = Color.Gold
                aw = 1
            ElseIf GInfo.FrameColor <> 0 Then
                FrameCol = Drawing.Color.FromArgb(GInfo.FrameColor)
                aw = 2
            Else
                FrameCol = Color.White
                aw = 1
            End If

            Dim penp As New Pen(FrameCol, aw)
            ' Moves the shape one pixel right and down from the cell corner; all coordinates below
            ' use the shifted values.
            StartY = StartY + 1
            StartX = StartX + 1
            ' ja is the arrow depth, an eighth of a column (RW 40 gives 5), and rounded ends use
            ' none. nein is the right edge x, r the offset to the vertical middle and z the bottom
            ' y; with RH 20, r is 8 and z is StartY plus 18.
            ja = RW \ 8
            If cgfPfeile = 3 Then ja = 0
            nein = StartX + Anztage * RW
            r = (RH \ 2) - 2
            z = StartY + RH - 2
            ' Segments are added as left side, then right side, then one horizontal edge.
            ' GraphicsPath joins consecutive segments of a figure, so the remaining edge (bottom
            ' for styles 1 and 2, top for style 3) is the joining segment. For the same reason the
            ' straight sides run in opposite directions for style 3.
            If ja1 = True Then
                If cgfPfeile = 1 Then 'rein mittig pfeil
                    gp.AddLine(StartX, StartY, StartX + ja, StartY + r)
                    gp.AddLine(StartX + ja, StartY + r, StartX, z)
                ElseIf cgfPfeile = 2 Then 'pfeil mit Fase
                    gp.AddLine(StartX + ja, StartY, StartX, StartY + r)
                    gp.AddLine(StartX, StartY + r, StartX + ja, z)
                ElseIf cgfPfeile = 3 Then
                    ' Left half circle of diameter RH-2, starting at the bottom (90 degrees) and
                    ' sweeping 180 degrees to the top.
                    gp.AddArc(StartX, StartY, RH - 2, RH - 2, 90, 180)
                End If
            Else
                If cgfPfeile = 3 Then
                    gp.AddLine(StartX, z, StartX, StartY + 1)
                Else
                    gp.AddLine(StartX, StartY + 1, StartX, z)
                End If
            End If
            If ja2 = True Then
                If cgfPfeile = 3 Then
                    ' Right half circle, starting at the top (270 degrees) and sweeping round to
                    ' the bottom.
                    gp.AddArc(nein - RH, StartY, RH - 2, RH - 2, 270, 180)
                Else
                    gp.AddLine(nein - ja, z, nein, StartY + r)
                    gp.AddLine(nein, StartY + r, nein - ja, StartY)
                End If
            Else
                If cgfPfeile = 3 Then
                    gp.AddLine(nein, StartY, nein, z)
                Else
                    gp.AddLine(nein, z, nein, StartY)
                End If
            End If
            ' Horizontal edge: style 1 draws the top edge from StartX, style 3 draws the bottom
            ' edge between the arc centres, and style 2 starts the top edge after the arrow tip
            ' when there is an arrival.
            If cgfPfeile = 1 Then
                'rein mittig pfeil
                lx = StartX
                nein = StartX + Anztage * RW - ja
                gp.AddLine(lx, StartY, nein, StartY)
            ElseIf cgfPfeile = 3 Then
                lx = CInt(StartX + RH / 2)
                nein = StartX + Anztage * RW - CInt(RH / 2)
                gp.AddLine(lx, StartY + RH - 2, nein, StartY + RH - 2)
            Else
                'Pfeil schräg links und rasternahes Ende ohne Pfeil
                If ja1 Then
                    lx = StartX + ja
                Else
                    lx = StartX
                End If
                nein = StartX + Anztage * RW - ja
                gp.AddLine(lx, StartY, nein, StartY)
            End If

            ' nR only gives the gradient bounds; a zero width or height would make the
            ' LinearGradientBrush constructor throw, hence the clamp to 1.
            nR = New Rectangle(StartX + 1, StartY + 1, Anztage * RW - 2, RH - 2)
            If nR.Height < 1 Then nR.Height = 1
            If nR.Width < 1 Then nR.Width = 1
            With grZimTag
                ' Options take priority among reserved bookings; blocking records, whether
                ' reserved or no-show, get a grey hatch instead of a colour.
                Select Case GInfo.Zustand
                    Case GZustand.Reserviert
                        If GInfo.Optionen Then
                            lbr = New Drawing2D.LinearGradientBrush(nR, cfgOptionColor, VColor(cfgOptionColor), Drawing2D.LinearGradientMode.Vertical)
                            .FillPath(lbr, gp)
                            lbr.Dispose()
                        Else
                            If GInfo.Gesperrt = True Then
                                hbr = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                                .FillPath(hbr, gp)
                                hbr.Dispose()
                            Else
                                lbr = New Drawing2D.LinearGradientBrush(nR, cfgResColor, VColor(cfgResColor), Drawing2D.LinearGradientMode.Vertical)
                                .FillPath(lbr, gp)
                                lbr.Dispose()
                            End If
                        End If
                    Case GZustand.ImHaus
                        lbr = New Drawing2D.LinearGradientBrush(nR, cfgInHausColor, VColor(cfgInHausColor), Drawing2D.LinearGradientMode.Vertical)
                        .FillPath(lbr, gp)
                        lbr.Dispose()

                    Case GZustand.Abgereist
                        lbr = New Drawing2D.LinearGradientBrush(nR, cfgAbgereistColor, VColor(cfgAbgereistColor), Drawing2D.LinearGradientMode.Vertical)
                        .FillPath(lbr, gp)
                        lbr.Dispose()

                    Case GZustand.NowShow
                        If GInfo.Gesperrt = False Then
                            lbr = New Drawing2D.LinearGradientBrush(nR, cfgNoShowColor, VColor(cfgNoShowColor), Drawing2D.LinearGradientMode.Vertical)
                            .FillPath(lbr, gp)
                            lbr.Dispose()
                        Else
                            hbr = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                            .FillPath(hbr, gp)
                            hbr.Dispose()
                        End If

                End Select
                ' The outline in the frame colour is drawn after the fill, so it lies on top of
                ' it.
                .DrawPath(penp, gp)
            End With
            gp.Dispose()
            penp.Dispose()

        Else
            ' Without end styles the bar is a plain rectangle with a solid fill and a 1 px black
            ' outline; nR is not clamped here.
            nR = New Rectangle(StartX + 1, StartY + 1, Anztage * RW - 2, RH - 2)

            With grZimTag
                Select Case GInfo.Zustand
                    Case GZustand.Reserviert
                        If GInfo.Optionen Then
                            br = New SolidBrush(cfgOptionColor)
                            .FillRectangle(br, nR)
                            br.Dispose()
                        Else
                            If GInfo.Gesperrt = True Then
                                hbr = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                                .FillRectangle(hbr, nR)
                                hbr.Dispose()
                            Else
                                br = New SolidBrush(cfgResColor)
                                .FillRectangle(br, nR)
                                br.Dispose()
                            End If
                        End If
                    Case GZustand.ImHaus
                        br = New SolidBrush(cfgInHausColor)
                        .FillRectangle(br, nR)
                        br.Dispose()

                    Case GZustand.Abgereist
                        br = New SolidBrush(cfgAbgereistColor)
                        .FillRectangle(br, nR)
                        br.Dispose()

                    Case GZustand.NowShow
                        If GInfo.Gesperrt = False Then
                            br = New SolidBrush(cfgNoShowColor)
                            .FillRectangle(br, nR)
                            br.Dispose()
                        Else
                            hbr = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                            .FillRectangle(hbr, nR)
                            hbr.Dispose()
                        End If

                End Select
                .DrawRectangle(pen, nR)
            End With

        End If
        ' Caption colour and font follow the same state; the Case Else font and brush are used
        ' only when Zustand is none of the four states.
        Select Case GInfo.Zustand
            Case GZustand.Reserviert
                If GInfo.Optionen Then
                    br = New SolidBrush(cfgFontOptionColor)
                    f = cfgFontOption
                Else
                    br = New SolidBrush(cfgFontResColor)
                    f = cfgFontRes
                End If

            Case GZustand.ImHaus
                br = New SolidBrush(cfgFontInHausColor)
                f = cfgFontInHaus
            Case GZustand.Abgereist
                br = New SolidBrush(cfgFontAbgereistColor)
                f = cfgFontAbgereist
            Case GZustand.NowShow
                br = New SolidBrush(cfgFontNoShowColor)
                f = cfgFontNoShow
            Case Else
                f = New Font("Arial", 8, FontStyle.Regular)
                br = New SolidBrush(Color.Black)
        End Select
        'Symboleinsatz
        mSymbole = ""
        sx = 0
        jy = 0
        ' Symbols are squares of half the row height, centred vertically: RH 20 gives 10 px icons
        ' drawn 5 px below StartY.
        nX = CInt(RH / 2)
        Rmain.Size = New Size(nX, nX)
        nY = StartY + CInt((RH - nX) / 2)
        ' The Gn flag draws image 7 at the right end of the bar, and jy reserves that width so the
        ' caption box ends before it.
        If WunschMgr Then
            jy = nX
            nein = CInt(StartX + Anztage * RW - jy)
            Dim ir As Image = ImListSymbole.Images(7)
            grZimTag.DrawImage(ir, nein, nY, nX, nX)
            ir.Dispose()
        End If
        ' Each digit in mSymbole is an index into ImListSymbole, drawn left to right in this
        ' order: 7 for Kv, 4 anchored, 5 remark, 6 birthday, 0 company balance, 1 guest balance.
        ' Only single-digit indexes fit, because each character is parsed on its own.
        If VipZ Then
            mSymbole = "7"
            ' arPos stays 0 when only the Kv symbol applies; any later symbol moves the whole row
            ' of symbols right by the arrow depth ja.
            arPos = 0
        End If
        If GInfo.Verankert Then
            mSymbole += "4"
            arPos = ja
        End If
        If GInfo.Bemerkung Then
            mSymbole += "5"
            arPos = ja
        End If
        If GInfo.Geburtstag Then
            mSymbole += "6"
            arPos = ja
        End If
        If GInfo.SaldoFirma Then
            mSymbole += "0"
            arPos = ja
        End If
        If GInfo.SaldoGast Then
            mSymbole += "1"
            arPos = ja
        End If

        iSymbol = 0
        nein = StartX + arPos
        ' sx sums the widths of the drawn symbols; three 10 px icons move the caption 30 px to the
        ' right.
        For i = 0 To mSymbole.Length - 1
            iSymbol = CInt(mSymbole.Substring(i, 1))
            Dim ir As Image = ImListSymbole.Images(iSymbol)
            grZimTag.DrawImage(ir, nein, nY, nX, nX)
            ir.Dispose()
            nein = nein + nX
            sx = sx + nX
        Next i

        ' The caption box starts after the arrow depth and the symbols; for styles 1 and 2 a
        ' quarter column is also taken off the width. Example: RW 40, 3 days, style 2, two 10 px
        ' symbols and no right icon give x = StartX+25 and width 120-10-20 = 90.
        If cgfPfeile = 1 Or cgfPfeile = 2 Then
            aRect = New RectangleF((StartX + ja) + sx, StartY + 1, (Anztage * RW) - (RW \ 4) - (jy + sx), RH - 3)
        Else
            aRect = New RectangleF((StartX + ja) + sx, StartY + 1, (Anztage * RW) - (jy + sx), RH - 3)
        End If

        sFormat = New StringFormat
        With sFormat
            .Alignment = StringAlignment.Center
            ' A zero-width box is widened to 1 px before DrawString.
            If aRect.Width = 0 Then aRect.Width = 1
            grZimTag.DrawString(TextF2.ToString, f, br, aRect, sFormat)
        End With
        br.Dispose()
        sFormat.Dispose()
        pen.Dispose()

        ' Result: the rows moved down from MatrixZeile (0 when the first row was free), or -1 for
        ' a clash in double display; the GoHome exits also return -1 but draw nothing.
        Ergebnis = ClipBereichR
GoHome:
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Darkens a colour by 50 per channel, stopping at 0, and forces full opacity: (200, 30, 100)
    ''' becomes (150, 0, 50). It gives the lower gradient colour of the bars.
    ''' </summary>
    Private Function VColor(ByVal C As Color) As Color

        Dim r As Integer = C.R
        Dim g As Integer = C.G
        Dim b As Integer = C.B
        r = r - 50
        g = g - 50
        b = b - 50
        If r < 0 Then r = 0
        If g < 0 Then g = 0
        If b < 0 Then b = 0
        Return Drawing.Color.FromArgb(255, r, g, b)

    End Function

    ''' <summary>
    ''' Places a marker's frame over the grid when its room has a grid row and its dates overlap the
    ''' visible days; it hides the frame when the room has no grid row, and leaves the frame
    ''' untouched for an empty room or no overlap.
    ''' </summary>
    Private Sub ShowMarkierung(ByVal MaMe As MarkierungsMerker)

        Dim mStart As Integer
        Dim mLinks, Zeile As Integer
        Dim ap As Point

        ' Last visible day: with mAnzTageImRaster 14 it is mStartDatum plus 13 days.
        Dim mStopDatum As Date = DateAdd(DateInterval.Day, mAnzTageImRaster - 1, mStartDatum)

        'sichtbar testen
        If MaMe.Zimmer.Length <> 0 AndAlso (MaMe.Von <= mStopDatum And MaMe.Bis >= mStartDatum) Then
            ' Dates before or after the visible range are clipped to the first or last column.
            If GetRasterZumZimmer(MaMe.Zimmer) Then
                If MaMe.Von >= mStartDatum Then
                    mStart = GetZelleZumDatum(MaMe.Von)

                Else
                    mStart = 0 'From Clip
                End If
                'Markierung enden am Ende des Rasters
                If MaMe.Bis <= mStopDatum Then
                    Zeile = GetZelleZumDatum(MaMe.Bis)

                Else
                    Zeile = mAnzTageImRaster - 1 'To Clip
                End If


            Else
                MaMe.Rahmen.Visible = False
                Exit Sub
            End If
            ap.X = 0
            ap.Y = 0
            ' Frame positions are screen coordinates, built from the screen position of
            ' PicZimTag's top-left corner.
            ap = PicZimTag.PointToScreen(ap)
            mLinks = ap.X

            With MaMe.Rahmen
                .Schrittbreite = RW
                .SchrittHoehe = RH
                ' Example: start column 3, end column 7 and RW 40 give Left = screen x + 121 and a
                ' width of 160, that is, end column minus start column times RW.
                .Top = ap.Y + (mFocusPosY * RH)
                .Left = mLinks + (mStart * RW) + 1
                .StartBreite = RW * (Zeile - mStart)
                .Schrittbreite = RW
                .SchrittHoehe = RH
                .ShowMarkierung(True)
                .Visible = True
            End With

        End If



    End Sub

    ''' <summary>
    ''' Turns the current rubber-band drag into one marker per grid row touched, then starts a
    ''' reservation or offers the toolbox.
    ''' </summary>
    Private Sub CreateResMarkierung()

        Dim c1, c2, r1, r2, RowA As Integer
        Dim tr As Point
        Dim minDat, maxDat As Date
        Dim MaMe As MarkierungsMerker

        c1 = rubberpos_orig.X
        c2 = c1 + rubbersize.Width
        ' Drags narrower than RW-2 pixels are ignored; the absolute width is checked, so leftward
        ' drags count too. The swap below makes c1 the left edge.
        If Math.Abs(rubbersize.Width) < RW - 2 Then Exit Sub
        If c1 > c2 Then
            Dim k As Integer = c1
            c1 = c2
            c2 = k
        End If

        r1 = rubberpos_orig.Y
        r2 = r1 + rubbersize.Height
        If r1 > r2 Then
            Dim k As Integer = r1
            r1 = r2
            r2 = k
        End If
        'Absolute Rasterpunkte bestimmen
        tr.X = 0
        tr.Y = 0
        tr = PicZimTag.PointToScreen(tr)
        ' Both y bounds become screen coordinates here; x is converted per row below.
        r1 = r1 + tr.Y  'Mouse Y Position
        r2 = r2 + tr.Y  'Ende Zeile
        ' One step per row height: a drag 50 px high with RH 20 visits r1, r1+20 and r1+40.
        For RowA = r1 To r2 Step RH
            'Pro Zeile ein Element
            Dim s As New System.Text.StringBuilder(128)
            Dim tr2 As Point = GetRasterInScreen(c1 + tr.X, RowA)
            Dim z As String = GetZimmerZumRaster(tr2.Y)
            ' The first position with no room ends the loop, so rows below it are not marked.
            If z = "" Then

                Exit For
            Else
                minDat = GetDatumZurZelle(tr2.X)
                ' Departure is the start day plus the columns dragged plus one: 120 px at RW 40
                ' gives minDat plus 4 days.
                maxDat = DateAdd(DateInterval.Day, (c2 - c1) / RW + 1, minDat)
                ' MaMe is filled without New, so it is a value type; each Add stores a copy of the
                ' current values, while Rahmen is a new frame for every row.
                With MaMe
                    .Zimmer = z
                    .Von = minDat
                    .Bis = maxDat
                    .Typ = MarkierungsTyp.ZimmerMark 'eigentlich leer
                    .Rahmen = New FrmBLPCursor
                    .Rahmen.Owner = Me
                    'EventHandler belegen
                    With .Rahmen
                        ' Each frame's navigation, status, expand and phone events are routed to
                        ' this form's handlers.
                        AddHandler .RahmenNavigation, AddressOf Focus_RahmenNavigation
                        AddHandler .RahmenStatus, AddressOf Focus_RahmenStatus
                        AddHandler .RahmenExpand, AddressOf Focus_RahmenExpand
                        AddHandler .TelefonGast, AddressOf TelfonAnzeige
                    End With
                    'Info zusammenstellen
                    'Multilanguage
                    With s
                        .Append(Mu.TransText("Zimmer: "))
                        .Append(z)
                        .Append("  " & Mu.TransText("Anr.:"))
                        .Append(minDat.ToShortDateString)
                        .Append("  " & Mu.TransText("Abr.:"))
                        .Append(maxDat.ToShortDateString)
                    End With

                    ' The info panel is refreshed for every row, so after the loop it shows the
                    ' last row's room and dates.
                    ZeigeInfoPanel(minDat, maxDat, z)
                    With .Rahmen
                        .InfoText = s.ToString
                        .Abreise = False
                        .Anreise = False
                        .StartBreite = c2 - c1
                        .SchrittHoehe = RH
                        ' The frame uses the raw drag x and the row's screen y, not values snapped
                        ' to cell borders; its width is the pixel width of the drag.
                        .Top = RowA
                        .Left = c1 + tr.X
                        .HintergrundFarbe = System.Drawing.Color.Aqua
                        .ShowMarkierung(True)
                        .Visible = True
                        .Focus()
                    End With

                    'in MRahmen legen
                    MRahmen.Add(MaMe)
                End With
            End If


        Next

        ' MRahmen is not cleared in this method, so its count includes any markers still stored.
        If MRahmen.Count > 0 Then
            If Cnf.GruppenMarkierung = False Then
                ' A single marker without group marking opens the reservation dialog directly with
                ' its dates and room, then removes the toolbox and all markings; otherwise the
                ' rubber-box toolbox is shown for the stored markers.
                If MRahmen.Count = 1 Then
                    'RohsuchReservierung
                    Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    MaMe = CType(MRahmen(0), MarkierungsMerker)
                    Dim Re As New FrmReservKomplex
                    'minDatum, maxDatum, Zimmer
                    Re.StarteReservierung(MaMe.Von, MaMe.Bis, MaMe.Zimmer)
                    Windows.Forms.Cursor.Current = Cursors.Default
                    KillToolBox()
                    KillMarkierungen()

                Else
                    ZeigToolbox(ToolBoxArten.RubberBoxen)
                    ' MehrfachReservierung
                End If
            Else
                ZeigToolbox(ToolBoxArten.RubberBoxen)
                'Buchungen splitten oder nur als Markierung ausweisen
            End If

        End If

    End Sub

End Class
