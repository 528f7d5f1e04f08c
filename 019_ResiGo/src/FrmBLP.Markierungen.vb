' Shows prices for a room's category and manages the movable frames (FrmBLPCursor windows) that
' mark a guest's blocks on the room/day grid. CreateGastMarkierung scans arMatrix row by row and
' opens one frame for each contiguous run of the guest's cells. Each frame is stored in MRahmen
' with its booking dates and arrival/departure flags. The frames report back through events:
' navigation and expand requests move the grid, and status events drop frames, switch one frame
' into move mode (type 2 with the move toolbox), or finish by calling RahmenAuswerten.
' RahmenAuswerten turns each frame's final position and width into a room move or a changed
' arrival/departure, after which KillMarkierungen and KillToolBox return the form to its idle
' state.
Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of room rows in the grid; it sets a frame's lower movement limit and ends the row
    ''' scan in CreateGastMarkierung.
    ''' </summary>
    Private mAnzZimmerImRaster As Integer
    ''' <summary>
    ''' Column of the cell found by GetRasterZurGastID; CreateGastMarkierung reads it, together with
    ''' mFocusPosY, as the start of a guest's run.
    ''' </summary>
    Private mFocusPosX As Integer

    ''' <summary>
    ''' Set to True when a frame enters move mode (status 1); cleared by KillMarkierungen and by
    ''' status 2 and 3 handling.
    ''' </summary>
    Private FunktionStop As Boolean

    ''' <summary>
    ''' Handed to each new frame as its InfoText.
    ''' </summary>
    Private mInfozeile As String

    ''' <summary>
    ''' True only while Navigationen and the DoEvents that follows it run on behalf of a frame's
    ''' navigation or expand event.
    ''' </summary>
    Private NavigationenVonDraussen As Boolean
    Private ToolboxAktiv As ToolBoxArten = ToolBoxArten.Keine
    Private MarkierteResNr As String = ""
    Private cKAT As New ClsReservKategorieTest
    Private prf As clsPreisFindung
    ''' <summary>
    ''' Message texts with indexes 0 to 76; ZeigeInfoPanel uses entries 73 and 74 as the captions
    ''' before the from and to dates.
    ''' </summary>
    Private MelTxt(76) As String

    ''' <summary>
    ''' Fills Panel2 with average and total prices for the category of Zimmer over von to Bis, one
    ''' row for each occupancy from 1 up to the category's bed count, capped at 4. Rows 2 to 4 and
    ''' every special-price label are hidden first, so only rows priced in this call become visible.
    ''' </summary>
    Private Sub ZeigeInfoPanel(ByVal von As Date, ByVal Bis As Date, ByVal Zimmer As String)

        If cKAT Is Nothing = False Then
            ' Panel2 replaces Panel1 here; KillMarkierungen swaps them back.
            Me.Panel1.Visible = False
            Me.Panel2.Visible = True
            Me.lblSonder.Visible = False
            Me.lblSonder1.Visible = False
            Me.lblSonder2.Visible = False
            Me.lblSonder3.Visible = False
            Me.lblSonder4.Visible = False
            Me.lblp2.Visible = False
            Me.lblp3.Visible = False
            Me.lblp4.Visible = False
            Me.lblSchnitt2.Visible = False
            Me.lblSchnitt3.Visible = False
            Me.lblSchnitt4.Visible = False
            Me.lblGesamt2.Visible = False
            Me.lblGesamt3.Visible = False
            Me.lblGesamt4.Visible = False

            ' Zimmer bekommen
            ' Kategorie bekommen
            ' Anzahl der Leistungen bekommen
            ' Leistungen Nr. 1 bis max.4
            ' aus Funktion Preisfindung den Preis bekommen und Eintragen

            Dim Kategorie As String
            Dim AnzBetten As Integer

            ' Room gives category, and category gives bed count; with 3 beds rows 1 to 3 are
            ' priced and row 4 stays hidden.
            Kategorie = cKAT.GetKategorieZumZimmer(Zimmer)
            AnzBetten = cKAT.GetKategorieBetten(Kategorie)

            Me.lblKatInfo.Text = MelTxt(73) & ": " & von.ToShortDateString & " " & MelTxt(74) & ": " & Bis.ToShortDateString

            Me.lblKategorie.Text = Kategorie

            ' The category's services are loaded for occupancy 1, then Leistung1 is read to price
            ' it; rows 2 to 4 repeat this with their occupancy, and prf is replaced each time, so
            ' it ends holding the last row's price.
            cKAT.GetKategorieLeistungen(Kategorie, 1)
            prf = New clsPreisFindung(von, Bis, cKAT.Leistung1, "", Kategorie, 1)

            If prf Is Nothing = False Then
                Me.lblSchnitt1.Text = FormatCurrency(prf.Schnittpreis)
                If prf.ProPerson = True Then
                    Me.lblProPerson.Visible = True
                Else
                    Me.lblProPerson.Visible = False
                End If

                ' When a special price applies, the total column shows the special total and the
                ' shared lblSonder header is shown; otherwise it shows the normal total.
                If prf.IsSonderPreis Then
                    Me.lblSonder.Visible = True
                    Me.lblSonder1.Visible = True
                    Me.lblGesamt1.Visible = True

                    Me.lblSonder1.Text = FormatCurrency(prf.SchnittpreisSonder)
                    Me.lblGesamt1.Text = FormatCurrency(prf.GesamtpreisSonder)
                Else
                    Me.lblGesamt1.Text = FormatCurrency(prf.Gesamtpreis)
                End If

            End If

            ' Rows 2 to 4 become visible only if their average price is non-zero, but their total
            ' text and special labels are still filled from prf.
            If AnzBetten > 1 Then
                cKAT.GetKategorieLeistungen(Kategorie, 2)
                prf = New clsPreisFindung(von, Bis, cKAT.Leistung1, "", Kategorie, 2)
                If prf Is Nothing = False Then
                    If prf.Schnittpreis <> 0 Then
                        Me.lblp2.Visible = True
                        Me.lblSchnitt2.Visible = True
                        Me.lblGesamt2.Visible = True

                        Me.lblSchnitt2.Text = FormatCurrency(prf.Schnittpreis)
                    End If

                    If prf.IsSonderPreis Then
                        Me.lblSonder.Visible = True
                        Me.lblSonder2.Visible = True
                        Me.lblSonder2.Text = FormatCurrency(prf.SchnittpreisSonder)
                        Me.lblGesamt2.Text = FormatCurrency(prf.GesamtpreisSonder)
                    Else
                        Me.lblGesamt2.Text = FormatCurrency(prf.Gesamtpreis)
                    End If
                End If
            End If

            If AnzBetten > 2 Then
                cKAT.GetKategorieLeistungen(Kategorie, 3)
                prf = New clsPreisFindung(von, Bis, cKAT.Leistung1, "", Kategorie, 3)
                If prf Is Nothing = False Then
                    If prf.Schnittpreis <> 0 Then
                        Me.lblp3.Visible = True
                        Me.lblSchnitt3.Visible = True
                        Me.lblGesamt3.Visible = True

                        Me.lblSchnitt3.Text = FormatCurrency(prf.Schnittpreis)
                    End If

                    If prf.IsSonderPreis Then
                        Me.lblSonder.Visible = True
                        Me.lblSonder3.Visible = True
                        Me.lblSonder3.Text = FormatCurrency(prf.SchnittpreisSonder)
                        Me.lblGesamt3.Text = FormatCurrency(prf.GesamtpreisSonder)
                    Else
                        Me.lblGesamt3.Text = FormatCurrency(prf.Gesamtpreis)
                    End If

                End If
            End If

            If AnzBetten > 3 Then
                cKAT.GetKategorieLeistungen(Kategorie, 4)
                prf = New clsPreisFindung(von, Bis, cKAT.Leistung1, "", Kategorie, 4)
                If prf Is Nothing = False Then
                    If prf.Schnittpreis <> 0 Then
                        Me.lblp4.Visible = True
                        Me.lblSchnitt4.Visible = True
                        Me.lblGesamt4.Visible = True

                        Me.lblSchnitt4.Text = FormatCurrency(prf.Schnittpreis)
                    End If

                    If prf.IsSonderPreis Then
                        Me.lblSonder.Visible = True
                        Me.lblSonder4.Visible = True
                        Me.lblSonder4.Text = FormatCurrency(prf.SchnittpreisSonder)
                        Me.lblGesamt4.Text = FormatCurrency(prf.GesamtpreisSonder)
                    Else
                        Me.lblGesamt4.Text = FormatCurrency(prf.Gesamtpreis)
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True if at least one frame was created. Nothing is created for GastID 0 or below, or
    ''' when the check below finds a blocking entry.
    ''' </summary>
    Private Function CreateGastMarkierung(ByVal GastID As Integer, Optional ByVal Y As Integer = 0) As Boolean

        Dim RMerker As MarkierungsMerker
        Dim Ergebnis As Boolean = False
        If GastID > 0 Then
            ' GastID ist in der Liste?
            Dim xFrei As Boolean = True

            If IsNothing(MRahmen) = True = False Then
                For Each RMerker In MRahmen
                    ' A new marking is refused if the guest is already marked or if any entry has
                    ' Typ 0 or 2; status 1 sets Typ 2 on the frame being moved.
                    If GastID = RMerker.GastID Or RMerker.Typ = 0 Or RMerker.Typ = 2 Then
                        xFrei = False
                        Exit For
                    End If
                Next
            End If

            If xFrei = True = True Then
                Dim YPos As Integer = 0
                Dim XPos As Integer = 0
                Dim AnReisen As Boolean = False
                Dim AbReisen As Boolean = False
                Dim verankert As Boolean = False
                Dim G As ClsGäste
                Dim xF As Boolean
                Dim xEnd As Integer
                Dim xRad As Integer
                Dim mP As Point
                Dim pl As Integer

                ' Walks the grid from row 0, column 0 onward, one run of the guest's cells per
                ' pass.
                While True
                    ' On success the position is read from mFocusPosY and mFocusPosX, so later
                    ' passes continue from the found cell.
                    If GetRasterZurGastID(GastID, YPos, XPos) = True Then
                        xF = True
                        YPos = mFocusPosY
                        XPos = mFocusPosX
                        xRad = mFocusPosX
                        ' Ende finden
                        For xEnd = mFocusPosX To mAnzTageImRaster - 1
                            If GastID <> arMatrix(YPos, xEnd).GastID Then Exit For
                            If arMatrix(YPos, xEnd).AbreisStatus = True Then AbReisen = True
                            If arMatrix(YPos, xEnd).AnreisStatus = True Then AnReisen = True
                        Next
                        mP.X = 0
                        mP.Y = 0
                        ' The frames are separate forms, so the grid origin is converted to screen
                        ' coordinates for their bounds and position.
                        mP = Me.PicZimTag.PointToScreen(mP)
                        pl = mP.X

                    Else
                        xF = False
                        ' xEnd equal to the day count makes the advance step below move on to the
                        ' next row.
                        xEnd = mAnzTageImRaster

                    End If

                    If xF = True Then
                        RMerker.GastID = GastID
                        RMerker.Zimmer = GetZimmerZumRaster(YPos)
                        ' Booking dates and the anchored flag are copied only when DQ reports the
                        ' guest as found.
                        G = DQ.GetGast(GastID)
                        If DQ.GastGefunden = True Then
                            RMerker.Von = G.Anreise
                            RMerker.Bis = G.Abreise
                            verankert = G.Verankert
                        End If
                        RMerker.AbStatus = AbReisen
                        RMerker.AnStaus = AnReisen
                        ' Typ 1 marks an ordinary frame; RahmenAuswerten acts only on this type.
                        RMerker.Typ = 1

                        RMerker.Rahmen = New FrmBLPCursor
                        RMerker.Rahmen.Owner = Me

                        Dim cf As FrmBLPCursor = RMerker.Rahmen
                        ' Frame events are routed to the handlers below, which find the matching
                        ' entry by comparing the sender with Rahmen.
                        AddHandler cf.RahmenNavigation, AddressOf Focus_RahmenNavigation
                        AddHandler cf.RahmenStatus, AddressOf Focus_RahmenStatus
                        AddHandler cf.RahmenExpand, AddressOf Focus_RahmenExpand
                        AddHandler cf.TelefonGast, AddressOf TelfonAnzeige

                        cf.GastID = GastID
                        cf.Verankert = verankert
                        cf.Abreise = AbReisen
                        cf.Anreise = AnReisen
                        cf.InfoText = mInfozeile

                        ' Movement limits: vertically from the first to the last room row,
                        ' horizontally over the day count plus one columns.
                        cf.ObereRandPosition = mP.Y
                        cf.UntereRandPosition = mP.Y + RH * (mAnzZimmerImRaster - 1)
                        cf.LinkeRandPosition = pl
                        cf.RechteRandPosition = pl + RW * (mAnzTageImRaster + 1)
                        ' Width covers the run only; for cells 3 to 5, xEnd 6 minus xRad 3 gives 3
                        ' * RW.
                        cf.StartBreite = RW * (xEnd - xRad)  ' Distanz X wobei xend schon Außerhalb 1 mehr
                        cf.Schrittbreite = RW
                        cf.SchrittHoehe = RH

                        cf.Top = mP.Y + (YPos * RH)
                        ' Left edge is one pixel right of the run's first column.
                        cf.Left = pl + (xRad * RW) + 1
                        cf.BewegenErlaubt = True

                        cf.HintergrundFarbe = Color.BlanchedAlmond
                        cf.MaxBreite = PicZimTag.Width
                        cf.ShowMarkierung(True)
                        cf.Visible = True
                        cf.Focus()
                        MRahmen.Add(RMerker)
                        Ergebnis = True
                    End If


                    ' Skips past the run; past the last column the scan wraps to the next row and
                    ' stops after the last room, so a guest spread over several rooms or runs gets
                    ' one frame per run.
                    XPos = xEnd + 1
                    If XPos >= mAnzTageImRaster Then
                        XPos = 0
                        YPos += 1
                        If YPos = mAnzZimmerImRaster Then Exit While
                    End If
                    ' Flags are reset so the next run does not inherit this run's arrival,
                    ' departure or anchored state.
                    AnReisen = False
                    AbReisen = False
                    verankert = False
                End While
            End If
        End If

        Return Ergebnis

    End Function

    ''' <summary>
    ''' Closes every frame, starts an empty MRahmen, closes the guest info window and the toolbox,
    ''' shows Panel1 again and clears FunktionStop.
    ''' </summary>
    Private Sub KillMarkierungen()

        Dim RMerker As MarkierungsMerker

        If IsNothing(MRahmen) = True = False Then
            For Each RMerker In MRahmen
                RMerker.Rahmen.Close()
            Next
        End If

        MRahmen = New ArrayList

        GastinfoFensterClose()
        KillToolBox()
        Me.Panel1.Visible = True
        Me.Panel2.Visible = False
        FunktionStop = False
    End Sub

    ''' <summary>
    ''' Passes a frame's navigation request to the grid and lets pending messages run before the
    ''' flag is cleared.
    ''' </summary>
    Private Sub Focus_RahmenNavigation(ByVal obj As Object, ByVal navArt As Nav, ByVal Anzahl As Integer)
        NavigationenVonDraussen = True
        Navigationen(navArt, Anzahl, 0)
        Application.DoEvents()
        NavigationenVonDraussen = False

    End Sub

    ''' <summary>
    ''' Handles a frame's expand request: the grid is navigated one step, then the horizontal limits
    ''' of the sending frame are recomputed, since RW and the grid's screen position may have
    ''' changed.
    ''' </summary>
    Private Sub Focus_RahmenExpand(ByVal obj As Object, ByVal art As Integer)
        Dim f As MarkierungsMerker
        For Each f In MRahmen
            If f.Rahmen Is obj Then

                NavigationenVonDraussen = True
                If art = 1 Then
                    ' For art 1 the start date moves one day earlier before the same TagePlus
                    ' navigation runs.
                    mStartDatum = DateAdd(DateInterval.Day, -1, mStartDatum.Date)
                End If
                Navigationen(Nav.TagePlus, 1, 0)
                Application.DoEvents()
                Dim mP As Point
                mP.X = 0
                mP.Y = 0
                mP = Me.PicZimTag.PointToScreen(mP)
                ' Step sizes and horizontal limits use the same formulas as in
                ' CreateGastMarkierung; the vertical limits stay as they were set.
                f.Rahmen.Schrittbreite = RW
                f.Rahmen.SchrittHoehe = RH

                f.Rahmen.LinkeRandPosition = mP.X
                f.Rahmen.RechteRandPosition = mP.X + RW * (mAnzTageImRaster + 1)
                f.Rahmen.MaxBreite = PicZimTag.Width
                NavigationenVonDraussen = False
                Exit Sub
            End If
        Next

    End Sub


    ''' <summary>
    ''' Status -1 removes all markings; 2 closes the sender and every other frame of the same guest;
    ''' 1 puts the sender into move mode and closes all others; 3 applies the frames' positions and
    ''' then removes all markings.
    ''' </summary>
    Private Sub Focus_RahmenStatus(ByVal obj As Object, ByVal Status As Integer)

        ' Auf Verschieben s1001 GacheSetzen wenn Verschieben aktiv ist Status 1
        '   bei - 1 alle Rahmen schließen 
        'bei 2 nur Gast ID Rahmen schließen
        'Bei 3 Alle Rahmen schließen
        Dim f As MarkierungsMerker
        Dim xStart As Integer
        Dim er As Boolean = False
        If Status = -1 Then
            KillMarkierungen()
            Exit Sub
        End If

        ' After Exit For, f keeps the entry whose frame raised the event; if none matches, nothing
        ' else happens.
        For Each f In MRahmen
            If f.Rahmen Is obj Then
                er = True
                Exit For
            End If
        Next

        If er = True Then
            If Status = 2 Then
                ' With GastID 0 or below, xStart stays 0 and the GastID > 0 test below removes no
                ' further frames.
                xStart = 0
                If f.GastID > 0 Then
                    xStart = f.GastID
                End If
                If f.Rahmen Is Nothing = False Then
                    f.Rahmen.Close()
                    MRahmen.Remove(f)
                End If

                ' Und löschen
                Do
                    er = False
                    For Each f In MRahmen
                        If f.GastID > 0 And f.GastID = xStart Then
                            er = True
                            Exit For
                        End If
                    Next
                    If er = True Then
                        If f.Rahmen Is Nothing = False Then
                            f.Rahmen.Close()
                            MRahmen.Remove(f)
                        End If
                    End If
                Loop Until er = False
                ' The toolbox and info window close only once the last frame is gone.
                If MRahmen.Count = 0 Then
                    KillToolBox()
                    GastinfoFensterClose()
                End If
                FunktionStop = False
            ElseIf Status = 1 Then
                ' Typ 2 on the located entry, with FunktionStop set, marks move mode; the move
                ' toolbox is shown, and the loop below closes every frame except the sender.
                f.Typ = 2
                FunktionStop = True
                GastinfoFensterClose()
                ZeigToolbox(ToolBoxArten.Bewegen)
                Do
                    er = False
                    For Each f In MRahmen
                        If f.Rahmen Is obj = False Then
                            er = True
                            Exit For
                        End If
                    Next
                    If er = True Then
                        If f.Rahmen Is Nothing = False Then
                            f.Rahmen.Close()
                            MRahmen.Remove(f)
                        End If
                    End If
                Loop Until er = False


            ElseIf Status = 3 Then
                ' Frames are evaluated before KillMarkierungen, because it closes them and empties
                ' MRahmen, which RahmenAuswerten reads.
                Dim xIsDaten As Boolean = RahmenAuswerten()
                KillToolBox()
                KillMarkierungen()
                FunktionStop = False
                If xIsDaten = True Then
                    DatenGeaendert()

                End If
                Me.Refresh()
            End If
        End If

    End Sub


    ''' <summary>
    ''' Converts each frame's screen position and width into a room and date range and sends changes
    ''' to blog.Reservierung. Returns True if any Umzug or AnAbreiseAendern call succeeded; an error
    ''' in one frame is logged and the next frame is still processed.
    ''' </summary>
    Private Function RahmenAuswerten() As Boolean
        ' mligltige groesse
        Dim xVonDatum As Date
        Dim xBisDatum As Date


        ' With a cell width of 9 or less or no row height, no frame is evaluated and False is
        ' returned.
        If RW <= 9 Or RH <= 0 Then
            RahmenAuswerten = False
            Exit Function
        End If
        Dim xEr As Boolean
        Dim f As MarkierungsMerker

        Dim GebuchtesZimmer As String
        Dim BuchungsVon As Date
        Dim BuchungsBis As Date

        Dim mpo As Point
        Dim RastervonZimmer As String
        Dim GastID As Integer

        xEr = False

        KillToolBox()
        If RW < 0 Then Exit Function
        For Each f In MRahmen

            Try
                ' Frame location gives the grid cell: its row selects the room, its column the
                ' start date.
                mpo = GetRasterInScreen(f.Rahmen.Location.X, f.Rahmen.Location.Y)

                RastervonZimmer = GetZimmerZumRaster(mpo.Y)

                xVonDatum = GetDatumZurZelle(mpo.X)
                ' Full cells in the width give the last night; a width of 3 * RW starting on the
                ' 10th ends on the 12th.
                xBisDatum = DateAdd(DateInterval.Day, (f.Rahmen.Width \ RW) - 1, xVonDatum)
                GastID = f.GastID
                GebuchtesZimmer = f.Zimmer


                BuchungsVon = f.Von
                BuchungsBis = f.Bis

                Select Case f.Typ
                    Case 1
                        If RastervonZimmer = GebuchtesZimmer = False Then
                            ' For a room move, a booking that starts before the visible start
                            ' keeps its own start, and one that ends after mStartDatum plus the
                            ' day count keeps its last night (departure minus one).
                            If BuchungsVon < mStartDatum Then xVonDatum = BuchungsVon
                            If BuchungsBis > DateAdd(DateInterval.Day, mAnzTageImRaster, mStartDatum) Then xBisDatum = DateAdd(DateInterval.Day, -1, BuchungsBis)
                            If blog.Reservierung.Umzug(GastID, GebuchtesZimmer, RastervonZimmer, xVonDatum, xBisDatum) = True Then

                                xEr = True
                            End If
                        ElseIf RastervonZimmer = GebuchtesZimmer = True Then
                            ' In the same room, dates change only if the run contained the arrival
                            ' or departure cell and the frame's range differs from the booked one.
                            If f.AnStaus = True Or f.AbStatus = True Then
                                ' An und Abreise nachgezogen???
                                Dim AbCheck As Date = DateAdd(DateInterval.Day, -1, BuchungsBis)
                                If (xVonDatum = BuchungsVon) = False Or (xBisDatum = AbCheck) = False Then
                                    ' Übergabeparameter bestimmen
                                    Dim n1 As Date
                                    Dim n2 As Date
                                    ' Only flagged ends are taken from the frame: if the frame
                                    ' ends on the 13th with departure flagged, n2 becomes the
                                    ' 14th, while an unflagged end keeps the booked date.
                                    If f.AnStaus = True Then
                                        n1 = xVonDatum
                                    Else
                                        n1 = f.Von
                                    End If
                                    If f.AbStatus = True Then
                                        n2 = DateAdd(DateInterval.Day, 1, xBisDatum)
                                    Else
                                        n2 = f.Bis
                                    End If
                                    If blog.Reservierung.AnAbreiseAendern(GastID, n1, n2) = True Then
                                        xEr = True
                                    End If
                                End If
                            End If
                        End If

                    Case 0
                        ' Fehler
                    Case 2

                End Select


            Catch
                ' The error is logged as handled, and the loop goes on with the next frame.
                gbl_ErrorBehandelt = True
                Fl.SchreibProblemLog("Fehler beim RahmenAuswerten ")

            End Try

        Next f
        Return xEr

    End Function


    ''' <summary>
    ''' The guest info window asks to drop the markings: blinking stops, then every frame is
    ''' removed.
    ''' </summary>
    Private Sub GinfoFenster_KillMarkierung(ByVal Obj As Object) Handles GinfoFenster.KillMarkierung
        BlinkStop()

        KillMarkierungen()
    End Sub

    ''' <summary>
    ''' Returns the toolbox state to idle: toolbar lock released, toolbox closed if present,
    ''' FrmBackLeiste re-enabled, labels cleared, hand cursor restored and the marked reservation
    ''' number emptied.
    ''' </summary>
    Private Sub KillToolBox()

        gbl_ToolbarSperre = False
        If IsNothing(toolBox) = False Then
            With toolBox
                .Visible = False
                .Close()
            End With
        End If
        My.Forms.FrmBackLeiste.Enabled = True
        Me.lblToolbox.Text = ""
        Me.lblToolbox.Visible = False
        Me.lblInfo.Text = ""
        Me.ToolboxAktiv = ToolBoxArten.Keine
        picZimmer.Cursor = Cursors.Hand
        MarkierteResNr = ""
    End Sub


End Class
