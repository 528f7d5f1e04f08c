' Paints two layers of the booking grid: an event strip with up to two rows of recurring events,
' and, for each room, its guest stays as framed or arrow-shaped bars with a label and status
' symbols. ZeichneEreignisse maps the entries of dtEvents onto day columns. It hands each run of
' equal text to ZeichneEreignis, which fills and labels one rectangle on grEvent.
' ZeichneGastZimmer loads one room's day rows and groups consecutive days of the same guest into
' stays, with TagesdatenRetten building the per-day buffer arMxHelp; it then calls
' ZeichneGastZeilen for each stay. ZeichneGastZeilen finds a row in arMatrix, records the stay
' there, reads the guest record to choose colours, shape and text, and draws onto grZimTag, with x
' positions as column index times RW and bar heights taken from RH.
Imports System.Text

Partial Friend Class frmBLP
    Inherits System.Windows.Forms.Form


    'wird über das Konfig-File gesteuert

    Private Sub ZeichneEreignisse()



        Dim Ereignis As String
        Dim EreignisOld As String
        Dim FarbeS As Integer
        Dim EFont As Font
        Dim Doppel As Boolean
        Dim DoppelAnz As Integer
        ' ArPrint holds the first event row and ArPrint2 the second, one slot per day column; both
        ' have upper bound mAnzTageImRaster, so they hold one slot more than the day count.
        Dim ArPrint(mAnzTageImRaster) As ERE
        Dim ArPrint2(mAnzTageImRaster) As ERE
        Dim Von As Date
        Dim Bis As Date
        Dim Anz As Integer


        Dim i As Integer
        Dim StartDT As Date
        Dim StartPosX As Integer
        Dim EreLen As Integer
        Dim AlreadyBooked As Boolean
        Dim FarbeW As Integer
        Dim FontNorm As Font
        Dim BlftagSchonBeschrieben As Boolean
        Dim Blf As Integer
        Dim Wd As Integer
        Dim Rc As Boolean


        ' Two passes over dtEvents follow. Pass 0 (Blf = 0) puts the first matching event of each
        ' day into ArPrint and raises Doppel when another event hits an already filled day. Pass 1
        ' runs only when Doppel was raised and fills ArPrint2.
        Ereignis = ""
        EreignisOld = ""
        Doppel = False
        BlftagSchonBeschrieben = False
        Blf = 0

        Do

            ' Leaving after pass 0 means no day had two events, so ArPrint2 stays empty and the
            ' second row is never drawn.
            If Blf = 1 And Doppel = False Then Exit Do

            For Each EventData As ClsEreignis In dtEvents

                Ereignis = EventData.Ereignis
                StartDT = EventData.Von
                Bis = EventData.Bis
                FarbeS = EventData.Farbe
                FontNorm = Fl.CreateFontsyle(EventData.Font)

                ' Positive colour values are negated and others pass unchanged, so ZeichneEreignis
                ' always receives a value of zero or below for Color.FromArgb.
                If FarbeS > 0 Then FarbeS = FarbeS * (-1)

                ' With cfgHalbtag the loop covers all mAnzTageImRaster + 1 slots, otherwise the
                ' last slot is left out; column i stands for mStartDatum plus i days.
                If cfgHalbtag Then Anz = mAnzTageImRaster Else Anz = mAnzTageImRaster - 1
                For i = 0 To Anz
                    Dim dtmo As Date = DateAdd("d", i, mStartDatum)

                    ' Both ends of the event period are inclusive.
                    If dtmo >= StartDT And dtmo <= Bis Then


                        'Which day are we on?
                        Wd = Weekday(dtmo, FirstDayOfWeek.Monday)


                        'Is the event applicable for this day?
                        Select Case Wd
                            ' Weekday with FirstDayOfWeek.Monday yields 1 for Monday through 7 for
                            ' Sunday, so each case reads the event's flag for that weekday.
                            Case 1 : Rc = EventData.Mon
                            Case 2 : Rc = EventData.Die
                            Case 3 : Rc = EventData.Mit
                            Case 4 : Rc = EventData.Don
                            Case 5 : Rc = EventData.Fre
                            Case 6 : Rc = EventData.Sam
                            Case 7 : Rc = EventData.Son

                        End Select

                        If Rc = True Then 'Yes, it is !


                            If Blf = 0 Then

                                ' A slot whose Ereignis was never set compares equal to "" under
                                ' VB string comparison, so the first event in dtEvents order takes
                                ' the day and later ones only set Doppel.
                                If ArPrint(i).Ereignis = "" Then
                                    ArPrint(i).Ereignis = Ereignis
                                    ArPrint(i).Farbe = FarbeS
                                    ArPrint(i).Font = FontNorm
                                    ' Without this flag nothing at all is drawn after the passes.
                                    BlftagSchonBeschrieben = True
                                Else
                                    Doppel = True
                                End If

                            Else
                                ' Text equal to the first-row text is skipped, so a day never
                                ' shows the same text in both rows; the first differing event to
                                ' find an empty ArPrint2 slot keeps it.
                                If ArPrint(i).Ereignis <> Ereignis Then
                                    If ArPrint2(i).Ereignis = "" Then
                                        ArPrint2(i).Ereignis = Ereignis
                                        ArPrint2(i).Farbe = FarbeS
                                        ArPrint2(i).Font = FontNorm
                                    End If

                                End If
                            End If

                        End If

                    End If
                Next

            Next

            Blf = Blf + 1

        Loop While Blf <= 1

        ' The per-day slots become runs: consecutive columns with equal text make one bar. For
        ' example, the texts A, A, empty, B, B, B give one ZeichneEreignis call for A at column 0
        ' with length 2 and one for B at column 3 with length 3.
        If BlftagSchonBeschrieben Then

            Ereignis = ""

            FarbeW = 0
            EFont = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))


            If cfgHalbtag Then Anz = mAnzTageImRaster Else Anz = mAnzTageImRaster - 1

            For i = 0 To Anz
                If EreignisOld <> ArPrint(i).Ereignis Then 'ein neuer Tag oder ew gibt es nicht

                    ' A change of text first draws the run collected so far and resets it; an
                    ' empty slot only closes the run and opens none.
                    If EreignisOld <> "" Then
                        ZeichneEreignis(Ereignis, StartPosX, EreLen, Doppel, 1, FarbeW, EFont)
                        Ereignis = ""
                        EreignisOld = "" : EreLen = 0 : FarbeW = 0
                    End If

                    If ArPrint(i).Ereignis <> "" Then
                        Ereignis = ArPrint(i).Ereignis
                        EreignisOld = Ereignis
                        StartPosX = i
                        EreLen = 1
                        FarbeW = ArPrint(i).Farbe
                        EFont = ArPrint(i).Font
                    End If

                ElseIf Ereignis <> "" Then

                    ' Same text as the open run extends it by one column; empty slots after a
                    ' closed run leave Ereignis empty and are passed over.
                    EreLen = EreLen + 1

                End If
            Next

            ' Runs are drawn only when a change is seen, so a run reaching the last column is
            ' drawn here.
            If Ereignis <> "" Then

                ZeichneEreignis(Ereignis, StartPosX, EreLen, Doppel, 1, FarbeW, EFont)

            End If


            'Doppelt bel. formulieren
            If Doppel = True Then


                ' The second row repeats the run building on ArPrint2 with Zeile 2, which
                ' ZeichneEreignis places in the upper half of the strip.
                EreignisOld = ""
                Ereignis = ""
                StartPosX = 0
                EreLen = 0

                For i = 0 To Anz
                    If EreignisOld <> ArPrint2(i).Ereignis Then 'ein neuer Tag oder ew gibt es nicht

                        If EreignisOld <> "" Then
                            ZeichneEreignis(Ereignis, StartPosX, EreLen, Doppel, 2, FarbeW, EFont)
                            EreignisOld = ""
                            Ereignis = ""
                            EreLen = 0
                            FarbeW = 0
                        End If

                        If ArPrint(i).Ereignis <> "" Then
                            EreignisOld = ArPrint2(i).Ereignis
                            Ereignis = EreignisOld
                            StartPosX = i
                            EreLen = 1
                            FarbeW = ArPrint2(i).Farbe
                            EFont = ArPrint2(i).Font
                        End If

                    ElseIf Ereignis <> "" Then

                        EreLen = EreLen + 1

                    End If
                Next

                If Ereignis <> "" Then

                    ZeichneEreignis(Ereignis, StartPosX, EreLen, Doppel, 2, FarbeW, EFont)

                End If

            End If

        End If

    End Sub


    ''' <summary>
    ''' Draws one event bar of Dauer columns, starting at column StartPosX, on grEvent: filled with
    ''' Farbe, outlined in white and labelled with Text, which is centred both ways in EFont.
    ''' </summary>
    Private Sub ZeichneEreignis(ByVal Text As String, ByVal StartPosX As Integer, ByVal Dauer As Integer, ByVal Doppel As Boolean, ByVal Zeile As Integer, ByVal Farbe As Integer, ByVal EFont As Font)

        Dim SchriftAusrichtung As New StringFormat
        Dim RectEreignis As Rectangle
        Dim RectEreignisF As RectangleF
        Dim x As Integer
        Dim FEreignis As New Pen(Color.White, 1)
        Dim BEreignis As SolidBrush
        Dim FontBrush As SolidBrush

        ' A missing font falls back to Arial 8 point.
        If EFont Is Nothing Then
            EFont = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If


        Dim cFarbe As New Color
        cFarbe = Color.FromArgb(Farbe)

        BEreignis = New SolidBrush(cFarbe)


        Dim Hoehe As Integer

        ' The strip height is split into two rows of Hoehe pixels; Zeile 1 uses the lower half and
        ' any other value the upper half. For a 41-pixel strip Hoehe is 19, so row 1 starts at y
        ' 19 and row 2 at y 0.
        Hoehe = (PicEreignis.Height \ 2) - 1

        If Zeile = 1 Then
            x = Hoehe
        Else
            x = 0
        End If


        ' The column index becomes pixels: with RW 30, column 2 and Dauer 3 give x 60 and width
        ' 90. Under cfgHalbtag the bar moves left by RW \ 2 plus one pixel, to x 44, so it begins
        ' and ends in the middle of a day column.
        StartPosX = StartPosX * RW

        If cfgHalbtag Then RectEreignis = New Rectangle((StartPosX - (RW \ 2)) - 1, x, Dauer * RW, Hoehe) Else RectEreignis = New Rectangle(StartPosX, x, Dauer * RW, Hoehe)
        grEvent.FillRectangle(BEreignis, RectEreignis)

        ' The white outline uses the same rectangle and is drawn after the fill, so it lies on top
        ' of it.
        If cfgHalbtag Then RectEreignis = New Rectangle((StartPosX - (RW \ 2)) - 1, x, Dauer * RW, Hoehe) Else RectEreignis = New Rectangle(StartPosX, x, Dauer * RW, Hoehe)
        grEvent.DrawRectangle(FEreignis, RectEreignis)


        FontBrush = New SolidBrush(Color.Black)

        If cfgHalbtag Then RectEreignisF = New RectangleF((StartPosX - (RW \ 2)) - 1, x, Dauer * RW, Hoehe) Else RectEreignisF = New RectangleF(StartPosX, x, Dauer * RW, Hoehe)

        SchriftAusrichtung.Alignment = StringAlignment.Center
        SchriftAusrichtung.LineAlignment = StringAlignment.Center

        ' If drawing with the event font throws, gbl_ErrorBehandelt is set and the text is drawn
        ' once more with Microsoft Sans Serif 8.25; an exception from that second call is not
        ' caught here.
        Try
            grEvent.DrawString(Text, EFont, FontBrush, RectEreignisF, SchriftAusrichtung)
        Catch

            gbl_ErrorBehandelt = True

            EFont = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            grEvent.DrawString(Text, EFont, FontBrush, RectEreignisF, SchriftAusrichtung)
        End Try

        FontBrush.Dispose()
        SchriftAusrichtung.Dispose()
        BEreignis.Dispose()
        FEreignis.Dispose()

    End Sub
    ''' <summary>
    ''' Draws all stays of room Zimmer in one grid row, with YPos as the row's pixel top. It returns
    ''' the number of extra rows the room needed for overlapping stays: 0 if none, or -1 when a stay
    ''' failed and none was moved down. MatrixZeile, the running row index into arMatrix, is
    ''' advanced past every row used.
    ''' </summary>
    Private Function ZeichneGastZimmer(ByVal YPos As Integer, ByVal Zimmer As String, ByRef MatrixZeile As Integer) As Integer

        Dim R As Integer
        Dim DP As Date
        Dim DN As Date
        Dim AkGID, GID, Anztage As Integer
        Dim AkSP As Integer
        Dim tmpOld As Date

        Dim ErgebnisZeilen As Integer = 0

        Dim MyDTArray As List(Of clsMatrix)
        Dim MyDTArraySpez As List(Of clsMatrix)
        Dim Index As Integer
        Dim Max As Integer
        Dim DataRow As clsMatrix
        Dim MxGID As Integer
        Dim MxDatum As Date
        Dim Rc As clsMatrix
        Dim AkStartX As Integer
        Dim AkSpalte As Integer
        Dim AkMatrixZeile As Integer
        Dim tmpErgebnisZeilen As Integer = 0


        AkMatrixZeile = YPos
        ' The room's own row is counted first, and extra rows are added at the end only when
        ' ErgebnisZeilen is positive. For example, MatrixZeile 4 on entry with one stay moved down
        ' two rows leaves it at 7.
        MatrixZeile = MatrixZeile + 1

        ' Only rows whose ZimmerNr equals CInt(Zimmer) are copied into MyDTArraySpez, so Zimmer
        ' must be numeric text.
        dtMatrix = DQ.getBPLMatrixZimmer(mAnzTageImRaster, mStartDatum, Zimmer)

        MyDTArraySpez = New List(Of clsMatrix)

        For Each dt As clsMatrix In dtMatrix
            If dt.ZimmerNr = CInt(Zimmer) Then
                Rc = New clsMatrix
                Rc.Datum = dt.Datum
                Rc.AbreiseStatus = dt.AbreiseStatus
                Rc.AnreiseStatus = dt.AnreiseStatus
                Rc.AnzPersonen = dt.AnzPersonen
                Rc.GastID = dt.GastID
                Rc.GN = dt.GN
                Rc.KV = dt.KV
                Rc.ZimmerNr = dt.ZimmerNr
                MyDTArraySpez.Add(Rc)
            End If
        Next

        ' The rows are walked in list order, one per day, and consecutive rows of the same GastID
        ' form a stay that is drawn when it ends. AkGID is the open stay's guest (0 when none),
        ' AkSP its day count, AkSpalte and AkStartX its first column and pixel x, and tmpOld the
        ' date that would continue it.
        Max = MyDTArraySpez.Count

        If Max > 0 Then

            'Für jede Zeile
            For Index = 0 To Max - 1
                DataRow = MyDTArraySpez(Index)

                MxGID = DataRow.GastID
                MxDatum = DataRow.Datum

                ' The same guest on a date other than the day after the previous row means the
                ' stay has a gap. The part so far is drawn and AkGID is cleared, which makes the
                ' next block open a fresh stay from this row.
                If MxGID = AkGID And tmpOld <> MxDatum AndAlso AkGID > 0 Then 'Ausnahmesituation bei Wechsel ZK-GK, da sonst 2x eingetragen wird

                    tmpErgebnisZeilen = ZeichneGastZeilen(AkStartX, AkMatrixZeile, AkSP, AkGID, MatrixZeile, AkSpalte)

                    ' ErgebnisZeilen keeps the largest positive result, and -1 only while no
                    ' positive result has come. Results 0, -1, 2 move it from 0 to -1 to 2;
                    ' results 2, -1 keep 2.
                    If ErgebnisZeilen = 0 Then
                        ErgebnisZeilen = tmpErgebnisZeilen
                    Else
                        If tmpErgebnisZeilen > 0 And tmpErgebnisZeilen > ErgebnisZeilen Then ErgebnisZeilen = tmpErgebnisZeilen
                    End If
                    AkGID = 0

                End If

                ' A different guest, or a row with GastID 0, ends the open stay; a positive GastID
                ' then opens a new one.
                If MxGID <> AkGID Then

                    If AkGID > 0 Then

                        tmpErgebnisZeilen = ZeichneGastZeilen(AkStartX, AkMatrixZeile, AkSP, AkGID, MatrixZeile, AkSpalte)

                        If ErgebnisZeilen = 0 Then
                            ErgebnisZeilen = tmpErgebnisZeilen
                        Else
                            If tmpErgebnisZeilen > 0 And tmpErgebnisZeilen > ErgebnisZeilen Then ErgebnisZeilen = tmpErgebnisZeilen
                        End If
                        AkGID = 0
                        AkSP = 0

                    End If


                    If MxGID > 0 Then

                        ' Neu = True restarts arMxHelp with this row, so while a stay is open the
                        ' buffer holds one entry per counted day, in date order, matching AkSP.
                        TagesdatenRetten(DataRow, True)

                        AkGID = MxGID
                        ' GetZelleZumDatum gives the date's column index; the pixel x is that
                        ' index times RW.
                        AkSpalte = GetZelleZumDatum(MxDatum)

                        AkStartX = AkSpalte * RW

                        AkSP = 1

                    End If

                Else
                    TagesdatenRetten(DataRow, False)
                    AkSP = AkSP + 1
                End If

                ' tmpOld becomes the day after this row, the date a continuing row of the same
                ' guest must carry.
                tmpOld = DateAdd(DateInterval.Day, 1, MxDatum)
            Next

            ' A stay still open after the last row is drawn here.
            If AkGID > 0 Then

                tmpErgebnisZeilen = ZeichneGastZeilen(AkStartX, AkMatrixZeile, AkSP, AkGID, MatrixZeile, AkSpalte)

                If ErgebnisZeilen = 0 Then
                    ErgebnisZeilen = tmpErgebnisZeilen
                Else
                    If tmpErgebnisZeilen > 0 And tmpErgebnisZeilen > ErgebnisZeilen Then ErgebnisZeilen = tmpErgebnisZeilen
                End If

                AkGID = 0

            End If

        End If

        If ErgebnisZeilen > 0 Then MatrixZeile = MatrixZeile + ErgebnisZeilen

        ZeichneGastZimmer = ErgebnisZeilen

    End Function
    ''' <summary>
    ''' Either appends one day's guest data from R to arMxHelp or, with Neu, restarts the array with
    ''' this day as its only entry; ZeichneGastZeilen reads the entries in order, one per column of
    ''' the stay.
    ''' </summary>
    Private Sub TagesdatenRetten(ByRef R As clsMatrix, ByVal Neu As Boolean)

        Dim As_ok As Integer
        Dim As_sp As Integer
        Dim As_pa As Integer


        If Neu = True Then
            As_ok = 0
            ReDim arMxHelp(As_ok)
        Else
            ' The new last index is the old upper bound plus one: with entries 0 to 2, the day
            ' goes to index 3.
            As_ok = arMxHelp.GetUpperBound(0) + 1
            ReDim Preserve arMxHelp(As_ok)

        End If


        As_sp = As_ok

        arMxHelp(As_sp).GastID = R.GastID
        arMxHelp(As_sp).AnreisStatus = R.AnreiseStatus
        arMxHelp(As_sp).AbreisStatus = R.AbreiseStatus
        arMxHelp(As_sp).Kv = R.KV
        arMxHelp(As_sp).Gn = R.GN
        arMxHelp(As_sp).AnzPersonen = R.AnzPersonen

    End Sub

    ''' <summary>
    ''' Records one stay of Anztage days, starting at matrix column MatrixSpalte, in arMatrix and
    ''' draws it on grZimTag at StartX, StartY. It returns ColOut: the number of rows the stay was
    ''' moved down to avoid occupied cells, 0 if it fit in row MatrixZeile, or -1 when it clashed
    ''' with cfgDoppelAnzeigen set or fell beyond the last matrix row. arMxHelp must hold at least
    ''' Anztage entries.
    ''' </summary>
    Private Function ZeichneGastZeilen(ByVal StartX As Integer, ByVal StartY As Integer, ByVal Anztage As Integer, ByVal AkGID As Integer, ByRef MatrixZeile As Integer, ByVal MatrixSpalte As Integer) As Integer

        Dim HintBrush As SolidBrush
        Dim FillBrush As Drawing2D.HatchBrush
        Dim FontBrush As SolidBrush
        Dim SchriftAusrichtung As StringFormat
        Dim xw As Single
        Dim RVertikal As Rectangle
        Dim AlreadyBooked As Boolean
        Dim RectangleF_ As RectangleF
        Dim G As ClsGäste
        Dim sb As StringBuilder
        Dim sb1 As StringBuilder
        Dim xRes As Integer
        Dim Index As Integer
        Dim Daten As clsMatrix
        Dim ZeileFrei As Boolean
        Dim StartMatrixX As Integer
        Dim EndMatrixX As Integer
        Dim Frame As Pen
        Dim FrameColor As Integer
        Dim strDruckCPText As String
        Dim AkF As Font
        Dim VRG As Drawing2D.LinearGradientBrush
        Dim RectF As Rectangle
        Dim Besteller As String
        Dim StringContent As String
        Dim StringContent2 As String
        Dim i As Integer
        Dim dx As Integer
        Dim imgVersatz As Integer
        Dim Sh As Single
        Dim SymbolRahmen As Integer
        Dim SymbolSize As System.Drawing.Size
        Dim gtrbxVersatz As Boolean
        Dim gtrcbVersatz As Boolean
        Dim Anreise As Boolean
        Dim Abreise As Boolean
        Dim As_ok As Integer
        Dim x1, y1 As Integer
        Dim pfLeft, pfRight, pfY As Integer
        Dim gPath As Drawing2D.GraphicsPath
        Dim fcolor As Color
        Dim FPfeil As Pen
        Dim FrameBreite As Integer
        Dim dPfeilStart As Integer
        Dim ImageColumn As Integer
        Dim Image As Bitmap
        Dim FontSm As Font
        Dim ImageTop As Integer
        Dim ii_ As Integer
        Dim ImageLeft As Integer
        Dim BmpUnterkunftskategorie As Bitmap
        Dim ColOut As Integer

        Dim MxZeile As Integer = MatrixZeile
        Dim MxSpalte As Integer = MatrixSpalte
        ' The stay covers columns MxSpalte to EndMatrixX inclusive; a 3-day stay from column 5
        ' covers 5 to 7. Each stay from ZeichneGastZimmer opens with a count of 1, so Anztage is
        ' at least 1.
        EndMatrixX = MxSpalte + Anztage - 1

        If cfgDoppelAnzeigen = False Then

            Do

                'Gibt es eine freie Zeile
                For Index = MxSpalte To EndMatrixX
                    ' ZeileFrei is reset for each column and stays True only when the whole span
                    ' was scanned without a clash, which ends the search.
                    ZeileFrei = True
                    If arMatrix(MxZeile, Index).GastID > 0 Then

                        ' On a clash the stay moves down one row: StartY grows by RH, ColOut
                        ' counts the steps, and the scan starts again. It only steps while MxZeile
                        ' + 1 does not exceed the upper bound. Otherwise it returns -1 before anything is
                        ' stored or drawn.
                        If MxZeile + 1 <= arMatrix.GetUpperBound(0) Then
                            ColOut += 1
                            MxZeile = MxZeile + 1
                            StartY = StartY + RH
                            ZeileFrei = False
                            Exit For
                        Else
                            Return (-1)
                        End If

                    End If
                Next

                If ZeileFrei Then Exit Do

            Loop

        Else
            ' With cfgDoppelAnzeigen a clash does not move the stay: it is still written over the
            ' occupied cells of the same row and drawn, and only the return value of -1 reports
            ' it.
            For Index = MxSpalte To EndMatrixX
                ZeileFrei = True
                If arMatrix(MxZeile, Index).GastID > 0 Then
                    ColOut = -1                            'Overrun Error in DoubleBooking case
                    Exit For
                End If
            Next
        End If

        ' Each column takes the guest and the matching day from arMxHelp, read in order through
        ' As_ok starting at 0. Any day with an arrival or departure status, or a positive Gn or
        ' Kv, switches on the arrival end, the departure end or the matching symbol for the whole
        ' bar.
        For Index = MxSpalte To EndMatrixX

            If MxZeile <= arMatrix.GetUpperBound(0) Then

                With arMatrix(MxZeile, Index)

                    .GastID = AkGID
                    .Gn = arMxHelp(As_ok).Gn
                    .Kv = arMxHelp(As_ok).Kv
                    .AnreisStatus = arMxHelp(As_ok).AnreisStatus
                    .AbreisStatus = arMxHelp(As_ok).AbreisStatus
                    .AnzPersonen = arMxHelp(As_ok).AnzPersonen

                    With arMxHelp(As_ok)

                        If .AbreisStatus = True Then Abreise = True

                        If .AnreisStatus = True Then Anreise = True

                        If .Gn > 0 Then gtrbxVersatz = True
                        If .Kv > 0 Then gtrcbVersatz = True

                    End With

                    As_ok += 1

                End With

            Else
                ' MxZeile does not change inside this loop, so this happens at the first column,
                ' and nothing is written or drawn.
                Return (-1)
            End If

        Next

        ' The person count in the label is that of the stay's first day.
        xRes = arMxHelp(0).AnzPersonen
        StringContent2 = ""
        strDruckCPText = ""
        Besteller = ""
        sb = New StringBuilder(128)
        sb1 = New StringBuilder(128)

        ' GInfo is filled from the guest record only when DQ.GastGefunden reports a hit; the
        ' symbol flags are cleared first.
        G = DQ.GetGast(AkGID)

        GInfo.Optionen = False
        GInfo.Verankert = False
        GInfo.Bemerkung = False
        GInfo.Gesperrt = False
        GInfo.Geburtstag = False

        If DQ.GastGefunden Then

            ' Zustand is chosen in this order: departed, then no-show (arrival before
            ' Cnf.Arbeitsdatum without check-in), then in house, else reserved.
            If G.Abgereist = True Then
                GInfo.Zustand = GZustand.Abgereist
            Else
                If G.Anreise < Cnf.Arbeitsdatum And G.Eingecheckt = False Then
                    GInfo.Zustand = GZustand.NowShow
                Else
                    If G.Eingecheckt = True Then
                        GInfo.Zustand = GZustand.ImHaus
                    Else
                        GInfo.Zustand = GZustand.Reserviert
                    End If
                End If
            End If

            GInfo.SaldoFirma = False
            GInfo.SaldoGast = False

            ' Open balances are flagged only for departed guests; they later choose the red or
            ' gold frame and the balance symbols.
            If GInfo.Zustand = GZustand.Abgereist Then
                If G.Saldo <> 0 Then GInfo.SaldoGast = True
                If G.SaldoFirma <> 0 Then GInfo.SaldoFirma = True
            End If

            If G.Optionsdatum > MinDatum Then GInfo.Optionen = True
            If G.Geburtstag = True Then GInfo.Geburtstag = True
            GInfo.Verankert = G.Verankert
            If G.Bemerkung <> "" Then GInfo.Bemerkung = True

            ' A blocking entry is labelled with its short name and info line and gets a grey hatch
            ' instead of a state colour.
            If G.GastArt = Gastarten.Sperre Then
                GInfo.Gesperrt = True
                sb.Append(G.Kurzname & " ")
                sb.Append(G.Infozeile)
            End If

            GInfo.FrameColor = 0
            GInfo.FrameColor = G.Rahmenfarbe

            If GInfo.Gesperrt Then
                sb1.Append(sb)
            Else

                ' A normal guest's label is the person count, a space and sb. Without
                ' cgfMitBesteller, sb stays empty. With it, the orderer's short name and the info
                ' line are joined by " / ", or "* " takes the name's place when orderer and guest
                ' share the short name. An empty info line falls back to the guest's short name,
                ' so 2 persons, orderer X, guest Y and no info line give "2 X / Y".
                strDruckCPText = G.Kurzname
                StringContent2 = G.Infozeile

                If StringContent2 = "" Then StringContent2 = strDruckCPText

                If cgfMitBesteller Then

                    Besteller = G.KurznameBesteller

                    If Besteller <> strDruckCPText Then
                        sb.Append(Besteller)
                        sb.Append(" / ")
                        sb.Append(StringContent2)
                    Else
                        sb.Append("* ")
                        sb.Append(StringContent2)
                    End If

                End If

                With sb1
                    .Append(xRes)
                    .Append(" ")
                    .Append(sb)
                End With

            End If

        End If

        Frame = New Pen(Color.Black, 1)

        ' With cgfPfeile set, the bar is a GraphicsPath whose ends show arrival and departure.
        ' Styles 1 and 2 use pointed ends RW \ 8 deep, and style 3 uses half circles with no point
        ' depth; otherwise a plain rectangle with a black frame is drawn.
        If cgfPfeile > 0 Then

            gPath = New Drawing2D.GraphicsPath

            ' Frame colour order: an open guest balance gives red, an open company balance gold,
            ' then a non-zero Rahmenfarbe at width 2, else white.
            If GInfo.SaldoGast = True Then
                fcolor = Color.Red
                FrameBreite = 1
            ElseIf GInfo.SaldoFirma = True Then
                fcolor = Color.Gold
                FrameBreite = 1
            Else
                If GInfo.FrameColor <> 0 Then
                    fcolor = Color.FromArgb(GInfo.FrameColor)
                    FrameBreite = 2
                Else
                    fcolor = Color.White
                    FrameBreite = 1
                End If
            End If

            FPfeil = New Pen(fcolor, FrameBreite)

            ' The path starts one pixel inside the cell corner. pfRight is the right end x, StartY
            ' + pfY the middle height where points sit, and pfLeft the bottom y. With RW 40, RH
            ' 20, 3 days, and StartX 81 and StartY 11 after this shift, dPfeilStart is 5, pfRight
            ' 201, pfY 8 and pfLeft 29.
            StartY = StartY + 1
            StartX = StartX + 1

            dPfeilStart = RW \ 8

            If cgfPfeile = 3 Then dPfeilStart = 0

            pfRight = StartX + (Anztage * RW)
            pfY = (RH \ 2) - 2
            pfLeft = StartY + RH - 2

            ' At the arrival end, style 1 cuts a notch pointing into the bar and style 2 forms a
            ' point facing left. Style 3 draws a half circle of diameter RH - 2 from the bottom
            ' through the left to the top. Without an arrival the left edge is straight.
            If Anreise = True Then

                Select Case cgfPfeile
                    Case 1
                        gPath.AddLine(StartX, StartY, StartX + dPfeilStart, StartY + pfY)
                        gPath.AddLine(StartX + dPfeilStart, StartY + pfY, StartX, pfLeft)
                    Case 2
                        gPath.AddLine(StartX + dPfeilStart, StartY, StartX, StartY + pfY)
                        gPath.AddLine(StartX, StartY + pfY, StartX + dPfeilStart, pfLeft)
                    Case 3
                        gPath.AddArc(StartX, StartY, RH - 2, RH - 2, 90, 180)
                End Select

            Else

                ' For style 3 the straight left edge runs bottom to top and the right edge top to
                ' bottom, the same direction as the arcs they replace; styles 1 and 2 run the
                ' other way, like their pointed ends.
                If cgfPfeile = 3 Then
                    gPath.AddLine(StartX, pfLeft, StartX, StartY + 1)
                Else
                    gPath.AddLine(StartX, StartY + 1, StartX, pfLeft)
                End If

            End If

            ' At the departure end, style 3 closes with a right half circle; the other styles form
            ' a point at pfRight on the middle line, starting dPfeilStart to its left.
            If Abreise = True Then

                If cgfPfeile = 3 Then
                    gPath.AddArc(pfRight - RH, StartY, RH - 2, RH - 2, 270, 180)
                Else
                    gPath.AddLine(pfRight - dPfeilStart, pfLeft, pfRight, StartY + pfY)
                    gPath.AddLine(pfRight, StartY + pfY, pfRight - dPfeilStart, StartY)
                End If

            Else
                If cgfPfeile = 3 Then
                    gPath.AddLine(pfRight, StartY, pfRight, pfLeft)
                Else
                    gPath.AddLine(pfRight, pfLeft, pfRight, StartY)
                End If
            End If

            ' GraphicsPath joins each added segment to the end of the previous one, so one long
            ' edge appears as a joining segment: the bottom for styles 1 and 2, where this line
            ' adds the top, and the top for style 3, where this line adds the bottom between the
            ' arcs.
            If cgfPfeile = 1 Then
                x1 = StartX
                y1 = StartX + (Anztage * RW) - dPfeilStart
                gPath.AddLine(x1, StartY, y1, StartY)
            ElseIf cgfPfeile = 3 Then
                x1 = CInt(StartX + RH / 2)
                y1 = StartX + (Anztage * RW) - CInt(RH / 2)
                gPath.AddLine(x1, StartY + RH - 2, y1, StartY + RH - 2)
            Else
                If Anreise = True Then
                    x1 = StartX + dPfeilStart
                Else
                    x1 = StartX
                End If
                y1 = StartX + (Anztage * RW) - dPfeilStart
                gPath.AddLine(x1, StartY, y1, StartY)
            End If

            ' RectF only sizes the gradient; it is kept at least 1 by 1 because
            ' LinearGradientBrush rejects a rectangle with zero width or height.
            RectF = New Rectangle(StartX + 1, StartY + 1, (Anztage * RW) - 2, RH - 2)

            If RectF.Height < 1 Then RectF.Height = 1
            If RectF.Width < 1 Then RectF.Width = 1

            ' The fill is a vertical gradient from the state's configured colour to VColor of that
            ' colour, or a grey hatch for blocking entries that are reserved or no-shows; the
            ' outline is drawn after the fill, so it lies on top.
            With grZimTag
                Select Case GInfo.Zustand
                    Case GZustand.Reserviert
                        If GInfo.Optionen = True Then
                            VRG = New Drawing2D.LinearGradientBrush(RectF, cfgOptionColor, VColor(cfgOptionColor), Drawing2D.LinearGradientMode.Vertical)
                            .FillPath(VRG, gPath)
                            VRG.Dispose()
                        Else
                            If GInfo.Gesperrt = True Then
                                FillBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                                .FillPath(FillBrush, gPath)
                                FillBrush.Dispose()
                            Else
                                VRG = New Drawing2D.LinearGradientBrush(RectF, cfgResColor, VColor(cfgResColor), Drawing2D.LinearGradientMode.Vertical)
                                .FillPath(VRG, gPath)
                                VRG.Dispose()
                            End If
                        End If

                    Case GZustand.ImHaus
                        VRG = New Drawing2D.LinearGradientBrush(RectF, cfgInHausColor, VColor(cfgInHausColor), Drawing2D.LinearGradientMode.Vertical)
                        .FillPath(VRG, gPath)
                        VRG.Dispose()

                    Case GZustand.Abgereist
                        VRG = New Drawing2D.LinearGradientBrush(RectF, cfgAbgereistColor, VColor(cfgAbgereistColor), Drawing2D.LinearGradientMode.Vertical)
                        .FillPath(VRG, gPath)
                        VRG.Dispose()


                    Case GZustand.NowShow

                        If GInfo.Gesperrt = False Then
                            VRG = New Drawing2D.LinearGradientBrush(RectF, cfgNoShowColor, VColor(cfgNoShowColor), Drawing2D.LinearGradientMode.Vertical)
                            .FillPath(VRG, gPath)
                            VRG.Dispose()
                        Else
                            FillBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                            .FillPath(FillBrush, gPath)
                            FillBrush.Dispose()

                        End If

                End Select

                .DrawPath(FPfeil, gPath)

            End With

            gPath.Dispose()
            FPfeil.Dispose()

        Else

            ' Without arrow styles, the bar is the cell span less one pixel on each side, filled
            ' with the solid state colour.
            RVertikal = New Rectangle(StartX + 1, StartY + 1, (Anztage * RW) - 2, RH - 2)

            With grZimTag
                Select Case GInfo.Zustand

                    Case GZustand.Reserviert
                        If GInfo.Optionen Then
                            HintBrush = New SolidBrush(cfgOptionColor)
                            .FillRectangle(HintBrush, RVertikal)
                            HintBrush.Dispose()
                        Else
                            If GInfo.Gesperrt = True Then
                                FillBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                                .FillRectangle(FillBrush, RVertikal)
                                FillBrush.Dispose()
                            Else
                                HintBrush = New SolidBrush(cfgResColor)
                                .FillRectangle(HintBrush, RVertikal)
                                HintBrush.Dispose()
                            End If
                        End If

                    Case GZustand.ImHaus
                        HintBrush = New SolidBrush(cfgInHausColor)
                        .FillRectangle(HintBrush, RVertikal)
                        HintBrush.Dispose()


                    Case GZustand.Abgereist
                        HintBrush = New SolidBrush(cfgAbgereistColor)
                        .FillRectangle(HintBrush, RVertikal)
                        HintBrush.Dispose()

                    Case GZustand.NowShow
                        If GInfo.Gesperrt = False Then
                            HintBrush = New SolidBrush(cfgNoShowColor)
                            .FillRectangle(HintBrush, RVertikal)
                            HintBrush.Dispose()
                        Else
                            FillBrush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.BackwardDiagonal, Color.DarkGray, Color.LightGray)
                            .FillRectangle(FillBrush, RVertikal)
                            FillBrush.Dispose()

                        End If

                End Select

                .DrawRectangle(Frame, RVertikal)

            End With

        End If

        ' The text colour and font follow the same state; a Zustand outside the four listed falls
        ' back to black Arial 8.
        Select Case GInfo.Zustand
            Case GZustand.Reserviert
                If GInfo.Optionen = True Then
                    FontBrush = New SolidBrush(cfgFontOptionColor)
                    AkF = cfgFontOption
                Else
                    FontBrush = New SolidBrush(cfgFontResColor)
                    AkF = cfgFontRes
                End If

            Case GZustand.ImHaus
                FontBrush = New SolidBrush(cfgFontInHausColor)
                AkF = cfgFontInHaus

            Case GZustand.Abgereist
                FontBrush = New SolidBrush(cfgFontAbgereistColor)
                AkF = cfgFontAbgereist

            Case GZustand.NowShow
                FontBrush = New SolidBrush(cfgFontNoShowColor)
                AkF = cfgFontNoShow

            Case Else
                AkF = New Font("Arial", 8, FontStyle.Regular)
                FontBrush = New SolidBrush(Color.Black)

        End Select

        StringContent = ""
        Sh = 0
        xw = 0

        ' Symbols are squares of half the row height, centred vertically: with RH 20 they are 10
        ' pixels wide and start 5 pixels below StartY.
        SymbolRahmen = CInt(RH / 2)
        SymbolSize = New System.Drawing.Size(SymbolRahmen, SymbolRahmen)
        ImageTop = StartY + CInt((RH - SymbolRahmen) / 2)

        ' A positive Gn on any day puts symbol 7 at the right end of the bar and reserves its
        ' width in xw, which the text area later gives up.
        If gtrbxVersatz = True Then
            xw = SymbolRahmen
            ImageLeft = CInt(StartX + (Anztage * RW) - xw)
            BmpUnterkunftskategorie = New Bitmap(SymbolRahmen, SymbolRahmen)
            BmpUnterkunftskategorie.Dispose()
            BmpUnterkunftskategorie = ImListSymbole.Images(7)
            grZimTag.DrawImage(BmpUnterkunftskategorie, ImageLeft, ImageTop, SymbolRahmen, SymbolRahmen)
            BmpUnterkunftskategorie.Dispose()
        End If

        ' StringContent lists the left-hand symbols as one-digit indices into ImListSymbole, in
        ' this order. imgVersatz ends as dPfeilStart when any flag after the Kv one is set, which
        ' moves the symbols past the arrival point.
        If gtrcbVersatz Then
            StringContent = "7"
            imgVersatz = 0
        End If

        If GInfo.Verankert Then
            StringContent &= "4"
            imgVersatz = dPfeilStart
        End If

        If GInfo.Bemerkung Then
            StringContent &= "5"
            imgVersatz = dPfeilStart
        End If

        If GInfo.Geburtstag Then
            StringContent &= "6"
            imgVersatz = dPfeilStart
        End If

        If GInfo.SaldoFirma Then
            StringContent &= "0"
            imgVersatz = dPfeilStart
        End If

        If GInfo.SaldoGast Then
            StringContent &= "1"
            imgVersatz = dPfeilStart
        End If

        ImageColumn = 0
        ImageLeft = StartX + imgVersatz

        ' Each digit is drawn from left to right, one symbol width apart, and Sh sums the width
        ' used. For example, Verankert and Bemerkung with RH 20 give "45": two symbols, at StartX
        ' + imgVersatz and 10 pixels further on, and Sh 20.
        For ii_ = 0 To StringContent.Length - 1
            ImageColumn = CInt(StringContent.Substring(ii_, 1))
            Image = New Bitmap(SymbolRahmen, SymbolRahmen)
            Image.Dispose()
            Image = ImListSymbole.Images(ImageColumn)
            grZimTag.DrawImage(Image, ImageLeft, ImageTop, SymbolRahmen, SymbolRahmen)
            Image.Dispose()
            ImageLeft += SymbolRahmen
            Sh += SymbolRahmen
        Next

        ' The text area starts after the left symbols and loses their width and xw on the right;
        ' styles 1 and 2 also give up RW \ 4 for the departure point. With RW 40, 3 days, style 1,
        ' Sh 20 and no right symbol, the width is 120 - 10 - 20 = 90.
        If cgfPfeile = 1 Or cgfPfeile = 2 Then
            RectangleF_ = New RectangleF(CSng(StartX + dPfeilStart + Sh), StartY + 1, (Anztage * RW) - (RW \ 4) - (xw + Sh), RH - 3)
        Else
            RectangleF_ = New RectangleF(CSng(StartX + dPfeilStart + Sh), StartY + 1, (Anztage * RW) - (xw + Sh), RH - 3)
        End If

        SchriftAusrichtung = New StringFormat
        SchriftAusrichtung.Alignment = StringAlignment.Center


        grZimTag.DrawString(sb1.ToString, AkF, FontBrush, RectangleF_, SchriftAusrichtung)
        FontBrush.Dispose()
        SchriftAusrichtung.Dispose()
        Frame.Dispose()

        ' ZeichneGastZimmer keeps the largest positive ColOut as the room's count of extra rows.
        Return ColOut

    End Function

End Class
