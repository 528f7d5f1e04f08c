' Navigation and helper code for the room-by-day occupancy grid on this form. Grid columns are
' days counted from mStartDatum, and grid rows are rooms, starting at FirstRoomInRaster. The
' helpers convert between dates and columns, between screen points and cells, and between rooms or
' guest IDs and rows. They also place the window, fill the guest info panel, draw the rubber-band
' frame and print. Navigationen changes the start date, room offset or day count, reloads the
' data, and then redraws through ZeichneRasterUndDatum. ConfigurationSetzen copies the layout
' settings into the cfg fields and grid sizes that Platzierung and Navigationen later read.
Imports System.Drawing.Printing
Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

#Region "   Declarings"

    ''' <summary>
    ''' Builds Gids as a list of the distinct GastID values found in MRahmen, in the order they
    ''' first appear. For example, marks with guest IDs 5, 7, 5 give Gids = {5, 7}. When MRahmen is
    ''' empty, Gids stays Nothing, so callers must check for Nothing before using GetUpperBound.
    ''' </summary>
    Private Sub SammelGastIDS()

        ' -------------------------------------------------------------------------------------------
        '   Markierte Gäste sammeln
        ' -------------------------------------------------------------------------------------------

        Dim kk As Integer
        Dim jv As Integer
        ' Index of the last filled slot in Gids. Starting at -1 makes the first ReDim create
        ' exactly one element.
        Dim ii As Integer = -1
        ' True means the current ID is not yet in Gids and must be appended; the search loop sets
        ' it to False on a match.
        Dim present As Boolean

        ' Each call collects anew; IDs left from an earlier marking would count as already there.
        Gids = Nothing
        For Each mark As MarkierungsMerker In MRahmen

            jv = mark.GastID
            present = True

            If Not IsNothing(Gids) Then
                For kk = 0 To Gids.GetUpperBound(0)
                    If Gids(kk) = jv Then
                        present = False
                        Exit For
                    End If
                Next
            End If

            If present Then
                ii = ii + 1
                ' Preserve keeps the IDs already collected while the array grows by one for each
                ' new ID.
                ReDim Preserve Gids(ii)
                Gids(ii) = jv
            End If

        Next mark

    End Sub
    ''' <summary>
    ''' Runs when the toolbox raises its cancel event: the toolbox is removed first, then every cell
    ''' marking is removed.
    ''' </summary>
    Private Sub toolBox_abbruch(ByVal obj As Object) Handles toolBox.abbruch


        KillToolBox()
        KillMarkierungen()

    End Sub
    ''' <summary>
    ''' Returns True only when the user confirms message 31 and ClsGast.Storno returns 0. A return
    ''' value of 2 shows message 112, and any other nonzero value shows message 32. A GastID of zero
    ''' or less returns False without asking the user.
    ''' </summary>
    Private Function Storno(ByVal GastID As Integer) As Boolean

        ' ---------------------------------------------------
        '   Löschen eines einzelnen Gastes aus der Datenbank
        '   Wird über das Kontextmenü --> Löschen aufgerufen
        '   Für globales Löschen siehe clsGast.Storno
        ' ---------------------------------------------------

        Dim Rtn As Boolean = False
        Dim SqlErg As Integer
        Dim Gg As ClsGast

        If GastID > 0 Then

            Gg = New ClsGast(GastID)
            ' The guest's short name goes into Mel.Variablele_1 before message 31 is shown.
            Mel.Variablele_1 = Gg.Kurzname
            If Mel.Message(31) = MessageReturn.YES Then
                SqlErg = 0
                SqlErg = Gg.Storno("")
                If SqlErg = 0 Then
                    Rtn = True
                ElseIf SqlErg = 2 Then
                    Mel.Message(112)
                Else

                    Mel.Message(32)
                End If

            End If
            Gg = Nothing
        End If

        Storno = Rtn
    End Function
    ''' <summary>
    ''' Column index of a date in the grid. For example, a date three days after mStartDatum gives
    ''' 3, and a date before mStartDatum gives a negative value, so callers must range-check the
    ''' result against the visible day count.
    ''' </summary>
    Private Function GetZelleZumDatum(Datum As Date) As Integer

        Return CInt(DateDiff(DateInterval.Day, mStartDatum, Datum))

    End Function
    ''' <summary>
    ''' Inverse of GetZelleZumDatum. Because mStartDatum.Date is used, the time of day is dropped,
    ''' so column 0 is midnight of the start day.
    ''' </summary>
    Private Function GetDatumZurZelle(ZelleX As Integer) As Date

        ' -----------------------------------------------------------------------------
        '   Gibt das Datum einer Spalte zurück
        ' -----------------------------------------------------------------------------

        Return DateAdd(DateInterval.Day, ZelleX, mStartDatum.Date)

    End Function
    ''' <summary>
    ''' Converts a screen point into a grid cell of PicZimTag, where X is the day column and Y is
    ''' the room row, using the cell width RW and cell height RH. When either size is zero or less,
    ''' the function exits early and returns the default Point, which is (0, 0).
    ''' </summary>
    Private Function GetRasterInScreen(ScreenX As Integer, ScreenY As Integer) As System.Drawing.Point

        ' Nur für Bildschirm-Koordinaten innerhalb des Ziemrbildes
        ' Durch die RW-Korrektur kann auf dem picMatrixPic kann in Matrix x=-1; y=-1 vorkommen
        If RW <= 0 Or RH <= 0 Then Exit Function

        Dim translatedPos As Drawing.Point
        Dim translatedX As Integer
        Dim translatedY As Integer

        If RW > 0 Then

            '  Position im "RasterPanel" ermitteln
            translatedPos.X = ScreenX
            translatedPos.Y = ScreenY
            ' The PicZimTag control converts the point from screen coordinates to its own client
            ' coordinates, so the divisions below count cells from the control's top-left corner.
            translatedPos = PicZimTag.PointToClient(translatedPos)

            '  Position im  Raster und übergabe an die Variablen "mRasterPosX" und "mRasterPosY"
            translatedX = translatedPos.X \ RW
            ' For example, with RW = 30 a client X of 95 gives column 3. Integer division
            ' truncates toward zero, so a client X of -10 also gives column 0.
            translatedY = translatedPos.Y \ RH   ' \ == Ganzzahlige Division

            translatedPos.X = translatedX
            translatedPos.Y = translatedY

        Else
            translatedPos.X = 0
            translatedPos.Y = 0

        End If

        Return translatedPos

    End Function
    ''' <summary>
    ''' Room name shown in grid row Y. Any row outside arZimmerImRaster returns an empty string
    ''' instead of raising an index error.
    ''' </summary>
    Private Function GetZimmerZumRaster(ByVal Y As Integer) As String

        If Y < 0 Or Y > arZimmerImRaster.GetUpperBound(0) Then
            GetZimmerZumRaster = ""

        Else
            GetZimmerZumRaster = arZimmerImRaster(Y)

        End If

    End Function
    ''' <summary>
    ''' Scans every visible row and sets mFocusPosY to the row whose room matches. Because the loop
    ''' does not stop at a hit, the last matching row wins. The focus fields change only when a
    ''' match exists.
    ''' </summary>
    Private Function GetRasterZumZimmer(Zimmer As String) As Boolean

        ' -------------------------------------------------------------------------------------------
        '   Bestimmt (wenn vorhanden) die Y-Achse
        '   X bleibt bei 0, da dies nur mit Löschen zu tun hat
        ' -------------------------------------------------------------------------------------------

        Dim ii As Integer
        Dim Found As Boolean = False

        For ii = 0 To mAnzZimmerImRaster - 1 Step 1
            If Zimmer = GetZimmerZumRaster(ii) Then
                mFocusPosX = 0
                mFocusPosY = ii
                Found = True
            End If
        Next

        Return Found

    End Function
    ''' <summary>
    ''' Searches arMatrix row by row, then column by column, for the first cell holding GastID,
    ''' starting at row AbY and, in that first row only, at column Abx. Passing a previous hit as
    ''' the start lets a caller continue the search from there. mFocusPosX and mFocusPosY are
    ''' written only on a hit.
    ''' </summary>
    Private Function GetRasterZurGastID(ByVal GastID As Integer, Optional ByVal AbY As Integer = 0, Optional ByVal Abx As Integer = 0) As Boolean

        ' -------------------------------------------------------------------------------------------
        '   Bestimmt (wenn vorhanden) die Position der GastID + GastMatrix-Daten
        ' -------------------------------------------------------------------------------------------

        Dim ii As Integer
        Dim jj As Integer
        Dim Found As Boolean

        Found = False
        For jj = AbY To mAnzZimmerImRaster - 1 Step 1
            For ii = Abx To mAnzTageImRaster - 1 Step 1
                If arMatrix(jj, ii).GastID = GastID Then
                    mFocusPosX = ii
                    mFocusPosY = jj
                    Found = True
                    ' Setting the row counter to the row count makes the outer loop end after Exit
                    ' For leaves the inner one, which stops the search at the first hit.
                    jj = mAnzZimmerImRaster
                    Exit For
                End If
            Next ii
            ' Only the starting row begins at Abx; every later row is scanned from column 0.
            Abx = 0
        Next jj

        Return Found

    End Function
    ''' <summary>
    ''' Sets the position and size of the form below the application bar (gbl_ApplTop +
    ''' gbl_ApplHight) and to the right of FrmBackLeiste when that form is visible. It uses the
    ''' screen working area when gbl_Vollbild is set and gbl_WindowW / gbl_WindowH otherwise. With
    ''' cfgVollBild, the form takes the full available height. Without it, the height fits the
    ''' visible rooms.
    ''' </summary>
    Private Sub Platzierung()

        ' -------------------------------------------------------------------------------------------
        '   Errechnet und setzt die generelle Nutzerfreundliche Fensterposition bzw -Größe
        ' -------------------------------------------------------------------------------------------

        Dim ObenRechtsY As Integer


        Dim arZimmerHeight As Integer
        Dim FormHeight As Integer
        Dim RasterpanellHeight As Integer

        Dim mysc As Rectangle
        ' GetWorkingArea with an empty rectangle returns the working area, excluding taskbars, of
        ' the screen containing the origin.
        mysc = Screen.GetWorkingArea(mysc)

        If cfgVollBild Then
            If gbl_Vollbild Then
                Me.Top = gbl_ApplTop + gbl_ApplHight
                Me.Height = mysc.Height - gbl_ApplHight
                If FrmBackLeiste.Visible Then
                    Me.Width = mysc.Width - (FrmBackLeiste.Width)
                    Me.Left = FrmBackLeiste.Width
                Else
                    Me.Left = gbl_ApplLeft
                    Me.Width = mysc.Width
                End If
            Else
                Me.Top = gbl_ApplTop + gbl_ApplHight
                Me.Height = gbl_WindowH - gbl_ApplHight
                If FrmBackLeiste.Visible Then
                    Me.Width = gbl_WindowW - (FrmBackLeiste.Width)
                    Me.Left = FrmBackLeiste.Left + FrmBackLeiste.Width
                Else
                    Me.Left = gbl_ApplLeft
                    Me.Width = gbl_WindowW
                End If

            End If

        Else

            If gbl_Vollbild Then
                ObenRechtsY = mysc.Height - gbl_ApplHight
            Else
                ObenRechtsY = gbl_WindowH - gbl_ApplHight
            End If

            Dim ZimAnzahl As Integer = Blog.Zimmer.GetZimmerZahlReal
            If mAnzZimmerImRaster > ZimAnzahl Then
                ' This step has a side effect: the visible room count itself is reduced to the
                ' real number of rooms, which also affects later room navigation.
                mAnzZimmerImRaster = ZimAnzahl
            End If

            ' Height needed for the rooms: 35 pixels per room plus 245 for the rest of the form.
            ' For example, 8 rooms give 280 + 245 = 525, so an available height of 700 becomes
            ' 525.
            arZimmerHeight = mAnzZimmerImRaster * 35
            FormHeight = 245
            RasterpanellHeight = arZimmerHeight + FormHeight

            If ObenRechtsY > RasterpanellHeight Then ObenRechtsY = RasterpanellHeight

            Const MinHeight As Integer = 280
            ' After capping the height to the content, it is raised to at least 280 and then
            ' capped again to the available height, so on a very small area the available height
            ' wins over the minimum.
            If ObenRechtsY < MinHeight Then ObenRechtsY = MinHeight

            If gbl_Vollbild Then
                If ObenRechtsY > mysc.Height - gbl_ApplHight Then ObenRechtsY = mysc.Height - gbl_ApplHight
                Me.Top = gbl_ApplTop + gbl_ApplHight
                If FrmBackLeiste.Visible Then
                    Me.Width = mysc.Width - (FrmBackLeiste.Width)
                    Me.Left = gbl_ApplLeft + FrmBackLeiste.Width
                Else
                    Me.Left = gbl_ApplLeft
                    Me.Width = mysc.Width
                End If
                Me.Height = ObenRechtsY
            Else
                Me.Top = gbl_ApplTop + gbl_ApplHight
                If ObenRechtsY > gbl_WindowH - gbl_ApplHight Then ObenRechtsY = gbl_WindowH - gbl_ApplHight
                If FrmBackLeiste.Visible Then
                    Me.Width = gbl_WindowW - (FrmBackLeiste.Width)
                    Me.Left = FrmBackLeiste.Left + FrmBackLeiste.Width
                Else
                    Me.Left = gbl_ApplLeft
                    Me.Width = gbl_WindowW
                End If
                Me.Height = ObenRechtsY
            End If

        End If


    End Sub
    ''' <summary>
    ''' Moves the visible grid according to Art, then redraws. Date-based cases shift mStartDatum or
    ''' change the day count and reload all data through LadeAlleDaten. Room cases only change
    ''' FirstRoomInRaster, and they skip the redraw when the offset stays the same.
    ''' </summary>
    Private Sub Navigationen(ByVal Art As Nav, Optional ByVal Anzahl As Integer = 0, Optional ByVal ZimmerNr As Integer = 0)

        ' -------------------------------------------------------------------------------------------
        '   Übernimmt Window-Switch und ScollBars
        '
        ' ! Bevor diese Funktion aufgerufen wird, muß die Function SichernGrid aufgerufen werden
        ' -------------------------------------------------------------------------------------------

        Static NavigationLaeuft As Boolean

        ' Calls made while a redraw is running or while an earlier navigation has not finished are
        ' dropped, so nested events cannot start a second reload.
        If mNeuZeichnenInArbeit Then Exit Sub
        If NavigationLaeuft Then Exit Sub
        NavigationLaeuft = True

        Dim JaNein As Boolean = True
        Dim LastFirstRoomZahl As Integer

        Select Case Art
            Case Nav.Monat
                mStartDatum = DateAdd(DateInterval.Month, Anzahl, mStartDatum.Date)
                LadeAlleDaten()
            Case Nav.Tag
                mStartDatum = DateAdd(DateInterval.Day, Anzahl, mStartDatum.Date)
                LadeAlleDaten()
            Case Nav.Woche
                ' The week case also shifts by Anzahl days, so the caller must pass the day count
                ' (for example 7) rather than a number of weeks.
                mStartDatum = DateAdd(DateInterval.Day, Anzahl, mStartDatum.Date)
                LadeAlleDaten()
            Case Nav.ZumDatum
                mStartDatum = CalendarNavigate1.Value
                LadeAlleDaten()
            Case Nav.Heute
                ' Starts the grid cfgTagVor days before the working date, so the working date
                ' appears in column cfgTagVor.
                mStartDatum = DateAdd(DateInterval.Day, 0 - cfgTagVor, Cnf.Arbeitsdatum)
                LadeAlleDaten()

            Case Nav.ZumZimmer

                If ZimmerNr <> 0 Then

                    '      Ermitteln welche Zimmer angezeigt werden
                    LastFirstRoomZahl = FirstRoomInRaster

                    Dim wanted = ZimmerNr.ToString
                    Dim zimZahl As String = ZimmerNr.ToString
                    Dim found As Integer = 0
                    Dim cp As Integer

                    ' Counts the rooms in dtZim that come before the wanted room; this count
                    ' becomes the new first visible row. Without cfgWartezimmer, rooms whose
                    ' number is 0 or less are neither counted nor matched. For example, with rooms
                    ' 0, 101, 102 and 103 and the wanted room 103, found is 2.
                    For Each Zi As clsZimmer In dtZim
                        cp = CInt(Zi.ZimmerNr.ToString)
                        If cfgWartezimmer Then
                            If Zi.ZimmerNr.ToString = wanted Then
                                Exit For
                            Else
                                found = found + 1
                            End If
                        Else
                            If cp > 0 Then
                                If Zi.ZimmerNr.ToString = wanted Then
                                    Exit For
                                Else
                                    found = found + 1
                                End If
                            End If
                        End If

                    Next

                    If found > -1 Then

                        FirstRoomInRaster = found

                        ' Clamps the offset so that a full page of rooms stays visible. For
                        ' example, with mAnzRooms = 20 and 8 visible rooms, found = 15 becomes 12,
                        ' and a negative result becomes 0.
                        If (FirstRoomInRaster + mAnzZimmerImRaster) > mAnzRooms Then FirstRoomInRaster = mAnzRooms - mAnzZimmerImRaster
                        If FirstRoomInRaster <= 0 Then FirstRoomInRaster = 0
                        If LastFirstRoomZahl = FirstRoomInRaster Then JaNein = False

                    End If

                End If

            Case Nav.Zimmer
                '      Ermitteln welche Zimmer angezeigt werden
                LastFirstRoomZahl = FirstRoomInRaster
                ' Scrolling up only clamps at 0: for example, an offset of 10 with Anzahl = -15
                ' gives -5, which becomes 0. Scrolling down also clamps at the last full page.
                FirstRoomInRaster += Anzahl
                If Anzahl > 0 Then
                    If (FirstRoomInRaster + mAnzZimmerImRaster) > mAnzRooms Then FirstRoomInRaster = mAnzRooms - mAnzZimmerImRaster
                    If FirstRoomInRaster <= 0 Then FirstRoomInRaster = 0
                Else
                    If FirstRoomInRaster <= 0 Then FirstRoomInRaster = 0
                End If
                If LastFirstRoomZahl = FirstRoomInRaster Then JaNein = False

            Case Nav.TageZahl
                mAnzTageImRaster = Anzahl
                LadeAlleDaten()
            Case Nav.TagePlus
                mAnzTageImRaster += Anzahl
                LadeAlleDaten()
        End Select

        ' JaNein is False only when a room navigation left FirstRoomInRaster unchanged; every
        ' other case redraws.
        If JaNein Then
            Me.SuspendLayout()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        End If

        NavigationLaeuft = False

    End Sub
    ''' <summary>
    ''' Fills the guest labels for the grid cell under the mouse, given as column MousePosX and row
    ''' MousePosY. The static mGastIDFixVereinfacht remembers the guest shown last, so moving within
    ''' the same guest's cells does not reload or blank the labels. ProgStand records the last step
    ''' reached, and an exception writes that step to both logs instead of propagating.
    ''' </summary>
    Private Sub SetzeInfoPanel(ByVal MousePosX As Integer, ByVal MousePosY As Integer)

        Static mGastIDFixVereinfacht As Integer
        Static SetzInfopanel As Boolean

        Dim ProgStand As Integer = 0
        Dim GID As Integer
        Dim test As String = ""
        Dim resnull As String = ""
        Dim BackGlobColor As Color

        If mNeuZeichnenInArbeit Then Exit Sub
        If SetzInfopanel Then Exit Sub
        ' Guard against re-entry while the panel is being filled. It is reset after Try/Catch, so
        ' it is also cleared after a logged error.
        SetzInfopanel = True
        ProgStand = 1

        Panel1.SuspendLayout()

        Try
            '   Infozeile Holen
            ProgStand = 2
            ' The label's current back color is used as the neutral color that the highlighted
            ' labels return to.
            BackGlobColor = Me.lblKurzname.BackColor

            '   In die Gastzeile springen
            ProgStand = 3
            ' A negative coordinate means no cell is hovered; GastID 0 then blanks the panel once
            ' and stays cached until a guest cell is hovered.
            If MousePosX > -1 And MousePosY > -1 Then
                GID = arMatrix(MousePosY, MousePosX).GastID
            Else
                GID = 0
            End If

            ProgStand = 4
            If GID <> mGastIDFixVereinfacht Then

                '   Suchen in vorgeladenen Daten
                ' ------------------------------
                FoundGuestRow = DQ.GetGast(GID)
                ProgStand = 5
                ' The cache is updated before the labels are filled, so if filling fails, the same
                ' guest is not retried until another guest is hovered.
                mGastIDFixVereinfacht = GID

                ' Labels blanken
                lblKurzname.Text = ""
                lblInfoZeile.Text = ""
                lblBesteller.Text = ""

                lblAnreise.Text = ""
                lblAbreise.Text = ""
                lblResNr.Text = ""
                lblBemerkung.Text = ""
                lblOption.Text = ""
                lblTelefon.Text = ""
                lblZeit.Text = ""

                lblZeit.BackColor = BackGlobColor
                lblOption.BackColor = BackGlobColor
                lblBemerkung.BackColor = BackGlobColor

                lblVerankert.Visible = False

                Me.lblSaldoGast.Text = ""
                Me.lblSaldoFirma.Text = ""
                Me.lblGeburtstag.Visible = False
                Me.lblSchnittpreis.Text = ""

                ProgStand = 6
                '   Wenn eine Zeile gefunden wurde, eine Zelle angeklickt ist und ein Gast in dieser Zelle ist
                If Not IsNothing(FoundGuestRow) AndAlso GID > 0 AndAlso DQ.GastGefunden Then

                    ProgStand = 7
                    lblKurzname.Text = FoundGuestRow.Kurzname
                    ' Dates not later than MinDatum are treated as unset and leave the label
                    ' blank.
                    If FoundGuestRow.Anreise > MinDatum Then
                        lblAnreise.Text = FormatDateTime(FoundGuestRow.Anreise, DateFormat.ShortDate)
                    End If

                    If FoundGuestRow.Abreise > MinDatum Then
                        lblAbreise.Text = FormatDateTime(FoundGuestRow.Abreise, DateFormat.ShortDate)
                    End If

                    ProgStand = 8
                    lblVerankert.Visible = FoundGuestRow.Verankert

                    If FoundGuestRow.Optionsdatum > MinDatum Then
                        lblOption.Text = FormatDateTime(FoundGuestRow.Optionsdatum, DateFormat.ShortDate)
                        ' An option date set for the guest is shown highlighted in gold.
                        lblOption.BackColor = Color.Gold
                    End If

                    mInfozeile = FoundGuestRow.Infozeile
                    If mInfozeile <> resnull Then
                        lblInfoZeile.Text = mInfozeile
                    End If

                    ProgStand = 9
                    test = FoundGuestRow.ReservierungsNr
                    lblResNr.Text = test

                    lblBemerkung.Text = FoundGuestRow.Bemerkung

                    If lblBemerkung.Text.Length > 0 Then
                        lblBemerkung.BackColor = Color.Gold
                        lblBemerkung.ForeColor = Color.Black
                    Else
                        lblBemerkung.BackColor = BackGlobColor
                        lblBemerkung.ForeColor = Color.White
                    End If

                    lblTelefon.Text = FoundGuestRow.Telefon

                    ProgStand = 10
                    Dim ax As String = FoundGuestRow.AnkunftZeit
                    ' The arrival time is highlighted only when the configured default time has at
                    ' least 5 characters and the guest has a different non-empty time. For
                    ' example, a default of 18:00 with a guest time of 20:30 turns gold, while a
                    ' guest time of 18:00 stays neutral.
                    If Cnf.AnkunftsZeit.Length >= 5 Then
                        If ax <> "" And Cnf.AnkunftsZeit <> ax Then
                            lblZeit.BackColor = Color.Gold
                        Else
                            lblZeit.BackColor = BackGlobColor
                        End If
                    Else
                        lblZeit.BackColor = BackGlobColor
                    End If

                    ProgStand = 11
                    If ax <> "" Then
                        ' Text that parses as a date or time is reformatted as a short time; any
                        ' other text is shown exactly as stored.
                        If IsDate(ax) Then
                            lblZeit.Text = CDate(ax).ToShortTimeString
                        Else
                            lblZeit.Text = ax
                        End If
                    Else
                        lblZeit.Text = ""
                    End If

                    ProgStand = 12
                    Me.lblSaldoGast.Text = FormatCurrency(FoundGuestRow.Saldo)
                    lblBesteller.Text = FoundGuestRow.KurznameBesteller
                    Me.lblSaldoFirma.Text = FormatCurrency(FoundGuestRow.SaldoFirma)
                    Me.lblGeburtstag.Visible = FoundGuestRow.Geburtstag
                    Me.lblSchnittpreis.Text = FormatCurrency(FoundGuestRow.Schnittpreis)

                    ProgStand = 13
                End If
            End If


        Catch Ex As Exception
            gbl_ErrorBehandelt = True
            Fl.SchreibArbeitsProtokoll("Es ist ein Fehler in ResiGo aufgetreten (SetzeInfoPanel; Error: " & ProgStand & " )", 0, "", 0)
            Fl.SchreibProblemLog("Fehler in SetzeInfoPanel; Error: " & ProgStand)
        End Try

        Panel1.ResumeLayout()
        SetzInfopanel = False
    End Sub
    ''' <summary>
    ''' Lays out the header buttons across the room column (picZimmer). The three sort buttons each
    ''' get a fifth of its width, and the fourth button takes the rest. For example, a width of 503
    ''' gives 100, 100, 100 and 203. Six equal icon buttons are then placed in a row below lblInfo.
    ''' </summary>
    Private Sub SortButtonsAnpassen()

        Dim LabelWidth As Integer = picZimmer.Width \ 5

        btmSortzimmer.Width = LabelWidth
        btmSortkategorie.Width = LabelWidth
        btmSortmerkmal.Width = LabelWidth
        btmUmschaltNameMekmal.Width = picZimmer.Width - (btmSortkategorie.Width + btmSortmerkmal.Width + btmSortzimmer.Width)

        btmSortzimmer.Left = 0
        btmSortkategorie.Left = LabelWidth
        btmSortmerkmal.Left = LabelWidth * 2
        btmUmschaltNameMekmal.Left = LabelWidth * 3

        Label3.Left = 0
        Label3.Width = picZimmer.Width

        Dim hh As Integer = PicEreignis.Height - 2
        ' Six buttons share the label width minus 6 pixels, one pixel of gap for each. For
        ' example, a width of 306 gives ww = 50.
        Dim ww As Integer = CInt((Label3.Width - 6) / 6)

        Dim ms As Size = New Size(ww, hh)
        Dim hp As Integer = lblInfo.Height + 1
        Dim pnt As Point = New Point(1, hp)

        '   Warteliste
        pnt = New Point(1, hp)
        btmWarteliste.Size = ms
        btmWarteliste.Location = pnt

        '   Wochemehr
        pnt = New Point((ww * 1) + 1, hp)
        btmWochemehr.Size = ms
        btmWochemehr.Location = pnt

        '   Wochekleiner
        pnt = New Point((ww * 2) + 2, hp)
        btmWochekleiner.Size = ms
        btmWochekleiner.Location = pnt

        '   Drucken
        pnt = New Point((ww * 3) + 3, hp)
        btmPrint.Size = ms
        btmPrint.Location = pnt

        '   SearchGast
        pnt = New Point((ww * 4) + 4, hp)
        btmSuchGast.Size = ms
        btmSuchGast.Location = pnt

        '  Schliessen
        pnt = New Point((ww * 5) + 5, hp)
        btmClose.Size = ms
        btmClose.Location = pnt

    End Sub
    ''' <summary>
    ''' Loads the icons for the six toolbar buttons from the color folder chosen by lay.Icons. A
    ''' value of 0 keeps the current images. Image.FromFile raises an exception for a missing file,
    ''' and this method does not catch it.
    ''' </summary>
    Private Sub LoadImages()

        If lay.Icons = 0 Then Exit Sub

        Dim ss As String = ""

        Select Case lay.Icons
            Case 1
                ss = gbl_AppPfad & "Icons\Blau\"
            Case 2
                ss = gbl_AppPfad & "Icons\Gelb\"
            Case 3
                ss = gbl_AppPfad & "Icons\Grau\"
            Case 4
                ss = gbl_AppPfad & "Icons\Grün\"
            Case 5
                ss = gbl_AppPfad & "Icons\Orange\"
            Case 6
                ss = gbl_AppPfad & "Icons\Rot\"
            Case 7
                ss = gbl_AppPfad & "Icons\Schwarz\"
        End Select
        ' Converts the backslashes to the platform's directory separator, so the same relative
        ' path works where the separator differs.
        ss = ss.Replace("\"c, IO.Path.DirectorySeparatorChar)

        Dim img As Image
        img = Image.FromFile(ss & "Drucken.png")
        btmPrint.BackgroundImage = img

        img = Image.FromFile(ss & "Mensch2.png")
        btmSuchGast.BackgroundImage = img

        img = Image.FromFile(ss & "LupePlus.png")
        btmWochemehr.BackgroundImage = img

        img = Image.FromFile(ss & "LupeMinus.png")
        btmWochekleiner.BackgroundImage = img

        img = Image.FromFile(ss & "3PfeileRund.png")
        btmWarteliste.BackgroundImage = img

        img = Image.FromFile(ss & "Home.png")
        btmClose.BackgroundImage = img

    End Sub
    ''' <summary>
    ''' Copies the layout settings from lay into the cfg fields and grid sizes, marks the active
    ''' sort button, sets the width of the room column and loads the two background images.
    ''' </summary>
    Private Sub ConfigurationSetzen()

        With lay
            cfgVollBild = .Vollbildmodus
            mAnzTageImRaster = .AnzahlSichtbareTage
            mAnzZimmerImRaster = .AnzahlSichtbareZimmer
            ' Keeps the configured room count, because Platzierung may reduce mAnzZimmerImRaster
            ' to the real number of rooms.
            RettAnzZimmerImRaster = mAnzZimmerImRaster
            cfgTagVor = .AnzahlTageVorStartdatum
            cfgBreite = .BreiteZimmerspalteProzent
            cgfPfeile = .PfeilTypen
            cfgZimSort = .ZimmerSortierung
            cfgFeiertag = .FeiertageAnzeigen
            cgfMitBesteller = .MitBesteller
            cfgDoppelAnzeigen = .DoppelbelegungNurEineZeile
            cfgWartezimmer = .WartelisteAnzeigen
            cfgHalbtag = .HalbtagDarstellung

            ' Neue Farben
            cfgHeuteColor = .ColKalenderHeute
            cfgDatumColor = .ColKalenderDatum
            cfgDatumFontColor = .FontKalenderDatumColor
            cfgDatumFont = .FontKalenderDatum
            cfgWoEndColor = .ColKalenderWochenend
            cfgWoEndFontColor = .FontKalenderWochenendColos
            cfgWoEndFont = .FontKalenderWochenend

            cfgResColor = .ColReservierung
            cfgInHausColor = .ColImHaus
            cfgAbgereistColor = .ColAbgereist
            cfgNoShowColor = .ColNoShow
            cfgOptionColor = .ColOption

            cfgFontResColor = .FontColReservierung
            cfgFontInHausColor = .FontColImHaus
            cfgFontAbgereistColor = .FontColAbgereist
            cfgFontNoShowColor = .FontColNoShow
            cfgFontOptionColor = .FontColOption
            cfgFontRes = .FontReservierung
            cfgFontInHaus = .FontImHaus
            cfgFontAbgereist = .FontAbgereist
            cfgFontNoShow = .FontNowShow
            cfgFontOption = .FontOption

            cfgMatrixBackColor = .ColMatrix
            cfgZimmerBackColor = .ColZimmerHintergrund
            cfgZimmerSchutzigColor = .ColZimmerSchmutzig

            cfgZimmerFont = .FontZimmerNormal
            cfgZimmerFontColor = .FontZimmerNormalcolor

            cfgZimmerDopFont = .FontZimmerDoppelbelegt
            cfgZimmerDopFontColor = .FontZimmerDoppelbelegtColor

            cfgHintergrundZimmer = .HintergrundZimmer
            cfgHintergrundRaster = .HintergrundRaster

        End With

        ' The active sort button gets a letter that depends on mSortierrichtung, and the other
        ' sort buttons are blanked. Values of cfgZimSort other than 0 and 1 leave all button texts
        ' unchanged.
        Select Case cfgZimSort
            Case 0
                btmSortmerkmal.Text = ""
                btmSortkategorie.Text = ""
                If mSortierrichtung = True Then
                    btmSortzimmer.Text = "K"
                Else
                    btmSortzimmer.Text = "J"
                End If
            Case 1
                btmSortzimmer.Text = ""
                btmSortmerkmal.Text = ""
                If mSortierrichtung = True Then
                    btmSortkategorie.Text = "K"
                Else
                    btmSortkategorie.Text = "J"
                End If
        End Select

        Splitter.Width = 5
        ' cfgBreite is used as a divisor, not as a percentage; the minimum of 1 prevents division
        ' by zero.
        If cfgBreite < 1 Then cfgBreite = 1

        ' For example, a form width of 1200 with cfgBreite = 5 gives 240, and with cfgBreite = 8
        ' it gives 150, which is raised to the minimum of 220.
        picZimmer.Width = Me.Width \ cfgBreite
        If picZimmer.Width < 220 Then picZimmer.Width = 220

        SortButtonsAnpassen()

        lblToolbox.Visible = False


        Try
            ' Raster Actual
            If cfgHintergrundRaster <> "" Then
                If System.IO.File.Exists(cfgHintergrundRaster) Then
                    BackImage0 = Drawing.Image.FromFile(cfgHintergrundRaster)
                Else
                    ' When the stored path does not exist, only the file name after the last
                    ' backslash is kept and searched in the Pictures folder under gbl_AppPfad. The
                    ' rebuilt path replaces the setting in cfgHintergrundRaster.
                    Dim p As Integer = cfgHintergrundRaster.LastIndexOf("\")
                    If p > 0 Then
                        cfgHintergrundRaster = cfgHintergrundRaster.Substring(p + 1)
                    End If

                    cfgHintergrundRaster = gbl_AppPfad & "Pictures\" & cfgHintergrundRaster

                    If System.IO.File.Exists(cfgHintergrundRaster) Then
                        BackImage0 = Drawing.Image.FromFile(cfgHintergrundRaster)
                    Else
                        BackImage0 = Nothing
                    End If
                End If
            Else
                BackImage0 = Nothing
            End If
        Catch
            BackImage0 = Nothing
            gbl_ErrorBehandelt = True
        End Try

        Try
            ' Zimmer Bild
            If cfgHintergrundZimmer <> "" Then
                If System.IO.File.Exists(cfgHintergrundZimmer) Then
                    BackImage1 = Drawing.Image.FromFile(cfgHintergrundZimmer)
                Else
                    ' Same fallback as for the grid image: only the file name is kept and searched
                    ' in Pictures under gbl_AppPfad.
                    Dim p As Integer = cfgHintergrundZimmer.LastIndexOf("\")
                    If p > 0 Then
                        cfgHintergrundZimmer = cfgHintergrundZimmer.Substring(p + 1)
                    End If

                    cfgHintergrundZimmer = gbl_AppPfad & "Pictures\" & cfgHintergrundZimmer

                    If System.IO.File.Exists(cfgHintergrundZimmer) Then
                        BackImage1 = Drawing.Image.FromFile(cfgHintergrundZimmer)
                    Else
                        BackImage1 = Nothing
                    End If
                End If
            Else
                BackImage1 = Nothing
            End If
        Catch
            ' Any failure while loading leaves the room column without a background image.
            BackImage1 = Nothing
            gbl_ErrorBehandelt = True
        End Try

    End Sub
#End Region

#Region "   Rubberbox"
    ''' <summary>
    ''' DrawReversibleFrame inverts the screen pixels along the frame, in screen coordinates.
    ''' Drawing the same rectangle a second time restores the screen, which is how RemoveRubberBox
    ''' erases it.
    ''' </summary>
    Private Sub DrawRubberBox()

        rubbervisible = True
        System.Windows.Forms.ControlPaint.DrawReversibleFrame(New Rectangle(rubberpos, rubbersize), Color.White, FrameStyle.Dashed)

    End Sub
    Private Sub RemoveRubberBox()
        ' The frame is redrawn only while it is visible; a second inversion without a visible
        ' frame would paint it instead of erasing it. rubberpos and rubbersize must not change
        ' between drawing and removing, or the old frame stays on the screen.
        If rubbervisible Then
            System.Windows.Forms.ControlPaint.DrawReversibleFrame(New Rectangle(rubberpos, rubbersize), Color.White, FrameStyle.Dashed)
        End If
        rubbervisible = False
    End Sub
    ''' <summary>
    ''' Stops the rubber-band timer before erasing the frame, so a timer tick cannot draw it again,
    ''' then marks the rubber box inactive.
    ''' </summary>
    Private Sub VernichteRubberbox()

        rubbertimer = False
        Me.TimerRubberBox.Enabled = False
        RemoveRubberBox()
        rubberboxAktiv = False

    End Sub
#End Region

#Region "   RechteMaustaste"
    ''' <summary>
    ''' Shows the info toolbox, then opens a new guest info window in the top-right corner of this
    ''' form, 10 pixels from the right edge and 5 pixels below the top. IDs of zero or less open
    ''' nothing.
    ''' </summary>
    Private Sub GastinfoFensterOpen(ByVal GastID As Integer)

        If GastID <= 0 Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        ZeigToolbox(ToolBoxArten.InfoFenster)

        GinfoFenster = New CFrmBLPGastinfo
        With GinfoFenster
            .StartPosition = FormStartPosition.Manual
            .Left = Me.Left + Me.Width - .Width - 10
            .Top = Me.Top + 5
            .ZeigGastInfo(GastID)
            GastInfoFensterAktiv = True
        End With

    End Sub
    ''' <summary>
    ''' Stops the blinking, closes the info window if one exists, removes the toolbox and clears the
    ''' active flag; this reverses GastinfoFensterOpen.
    ''' </summary>
    Private Sub GastinfoFensterClose()

        BlinkStop()
        If Not IsNothing(GinfoFenster) Then
            GinfoFenster.Close()
        End If
        KillToolBox()
        GastInfoFensterAktiv = False

    End Sub
    Private Sub btmClose_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmClose.Click
        ' Fensterverwaltung is called with this form before the form closes.
        Fensterverwaltung(Me, False)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Prints with a new PrintDocument on every call. The static DruckLaeuft blocks a second print
    ''' that would otherwise start while one is still running. Any error shows message 61 and clears
    ''' the flag, so printing can be tried again.
    ''' </summary>
    Private Sub DruckeZimmerspiegel()
        Static DruckLaeuft As Boolean

        If DruckLaeuft Then Exit Sub
        DruckLaeuft = True

        Try
            pdoc = New PrintDocument
            pdoc.Print()
            pdoc.Dispose()
        Catch
            Mel.Message(61)
            gbl_ErrorBehandelt = True
            DruckLaeuft = False
        End Try
        DruckLaeuft = False
    End Sub
#End Region

End Class
