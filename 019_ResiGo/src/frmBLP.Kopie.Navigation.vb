' Partial form code for a booking grid with rooms as rows and days as columns. It maps screen
' points to grid cells, cells to dates and rooms, and rooms or guests back to a focus cell, and it
' moves the visible window by date or by room before redrawing. It also fills the guest info panel
' for the cell under the mouse, sizes the form and its button rows, and handles a dashed selection
' frame, a guest info window, cancellation and printing. Shared state ties this together:
' mStartDatum is the date of column 0, FirstRoomInRaster is the first room row shown, arMatrix
' holds one GastID per cell, and mFocusPosX/mFocusPosY receive search hits. Platzierung and the
' width setup read cfgVollBild, mAnzZimmerImRaster and cfgBreite, which ConfigurationSetzen loads
' from lay, so those settings only take effect after that call.
#Region "Imports"

Imports System.Collections
Imports System.Media

#End Region

Partial Friend Class frmBLP
    Inherits System.Windows.Forms.Form

#Region "Kleine Funktionen"


    ''' <summary>
    ''' Returns each distinct reservation number of the guests marked in MRahmen, in order of first
    ''' appearance. Markers whose guest lookup fails are skipped.
    ''' </summary>
    Private Function SammelResNr() As ArrayList

        Dim lResNrArr As New ArrayList
        Dim GastID As Integer
        Dim MerkerResNr As String = ""
        Dim Gastneu As Boolean

        For Each m As MarkierungsMerker In MRahmen
            GastID = m.GastID
            ' Overwrites the shared FoundGuestRow field with each marker's guest, so afterwards it
            ' holds the last guest looked up.
            FoundGuestRow = DQ.GetGast(GastID)
            If DQ.GastGefunden Then
                Gastneu = True
                MerkerResNr = FoundGuestRow.ReservierungsNr
                ' An empty reservation number skips the duplicate scan and keeps Gastneu True, so
                ' every found guest without a number adds one more empty entry.
                If MerkerResNr <> "" Then
                    For Each Resnr As String In lResNrArr

                        If Resnr = MerkerResNr Then
                            Gastneu = False
                            Exit For
                        End If

                    Next
                End If
            Else
                Gastneu = False
            End If
            If Gastneu Then lResNrArr.Add(MerkerResNr)
        Next

        Return lResNrArr
    End Function
    ''' <summary>
    ''' Adds the GastIDs marked in MRahmen to the Gids array, skipping any ID already present. When
    ''' Gids is Nothing, the first occurrence of each ID counts as new.
    ''' </summary>
    Private Sub SammelGastIDS()
        Dim i As Integer = -1
        Dim GastID As Integer
        Dim Gastneu As Boolean

        For Each m As MarkierungsMerker In MRahmen
            GastID = m.GastID
            Gastneu = True
            If Not IsNothing(Gids) Then

                For k = 0 To Gids.GetUpperBound(0)
                    If Gids(k) = GastID Then
                        Gastneu = False
                        Exit For
                    End If
                Next
            End If

            If Gastneu Then
                i = i + 1
                ' Gids grows by one element per accepted ID, and ReDim Preserve keeps the entries
                ' already written.
                ReDim Preserve Gids(i)
                Gids(i) = GastID
            End If
        Next


    End Sub

    ''' <summary>
    ''' When the tool box raises its cancel event, the tool box is closed and all current markings
    ''' are cleared.
    ''' </summary>
    Private Sub toolBox_abbruch(ByVal obj As Object) Handles toolBox.abbruch
        KillToolBox()
        KillMarkierungen()
    End Sub
    ''' <summary>
    ''' Cancels one guest after a confirmation prompt that shows the guest's short name. Returns
    ''' True only when the user confirms and MyGast.Storno returns 0. Any other return code shows
    ''' one of two messages and returns False, and a GastID of 0 or less returns False without a
    ''' prompt.
    ''' </summary>
    Private Function Storno(ByVal GastID As Integer) As Boolean

        Storno = False


        If GastID > 0 Then

            Dim MyGast As New ClsGast(GastID)
            'Sicherheitsabfrage
            Mel.Variablele_1 = MyGast.Kurzname
            If Mel.Message(31) = Windows.Forms.DialogResult.OK Then
                Dim iRet As Integer = 0

                iRet = MyGast.Storno("")

                If iRet = 0 Then

                    Storno = True
                ElseIf iRet = 2 Then

                    Mel.Message(112)
                Else
                    Mel.Message(32)
                End If
            End If

            MyGast = Nothing

        End If


    End Function

    ''' <summary>
    ''' Gives the column index of a date relative to mStartDatum. For example, a start on the 1st
    ''' and a date on the 4th give column 3, and dates before the start give negative values.
    ''' </summary>
    Private Function GetZelleZumDatum(ByVal Datum As Date) As Integer

        GetZelleZumDatum = DateDiff(DateInterval.Day, mStartDatum, Datum)

    End Function
    ''' <summary>
    ''' Inverse of GetZelleZumDatum: column 3 yields the start date plus three days, with the time
    ''' part dropped.
    ''' </summary>
    Private Function GetDatumZurZelle(ByVal ZelleX As Integer) As Date

        GetDatumZurZelle = DateAdd(DateInterval.Day, ZelleX, mStartDatum.Date)

    End Function

    ''' <summary>
    ''' Converts screen coordinates into a grid cell by mapping the point into PicZimTag client
    ''' space and dividing by cell width RW and height RH. For example, with RW=40 and RH=20, client
    ''' point (85,45) gives cell (2,2).
    ''' </summary>
    Private Function GetRasterInScreen(ByVal ScreenX As Integer, ByVal ScreenY As Integer) As Point

        ' With a non-positive cell size the function leaves early and returns the default Point
        ' (0,0).
        If RW <= 0 Or RH <= 0 Then Exit Function
        'Point holen
        Dim P0 As Point
        Dim P1 As Point
        If RW > 0 Then
            P0.X = ScreenX
            P0.Y = ScreenY
            P1 = PicZimTag.PointToClient(P0)
            ' Integer division truncates toward zero, so client points up to one cell left of or
            ' above the grid still map to column or row 0.
            P0.X = P1.X \ RW
            P0.Y = P1.Y \ RH

        Else
            P0.X = 0
            P0.Y = 0
        End If

        Return P0
    End Function
    ''' <summary>
    ''' Returns the room label shown in grid row Y, or "" when Y lies outside arZimmerImRaster.
    ''' </summary>
    Private Function GetZimmerZumRaster(ByVal Y As Integer) As String

        If Y < 0 Or Y > arZimmerImRaster.GetUpperBound(0) Then Return ""
        Return arZimmerImRaster(Y)

    End Function
    Private Function GetRasterZumZimmer(ByVal Zimmer As String) As Boolean
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Zimmer im Raster per Merker finden und Focus drauf emstellen.
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        GetRasterZumZimmer = False

        ' The loop has no exit on a match, so when a label appears in several rows the last one
        ' gets the focus. Without a match, the focus fields stay unchanged.
        For Y = 0 To mAnzZimmerImRaster - 1

            If Zimmer = GetZimmerZumRaster(Y) Then
                mFocusPosX = 0
                mFocusPosY = Y

                GetRasterZumZimmer = True
            End If
        Next Y


    End Function


    ''' <summary>
    ''' Searches arMatrix row by row, starting at row AbY and column Abx, and puts the focus on the
    ''' first cell holding GastID. Passing the previous hit's position plus one column finds the
    ''' next occurrence.
    ''' </summary>
    Private Function GetRasterZurGastID(ByVal GastID As Integer, Optional ByVal AbY As Integer = 0, Optional ByVal Abx As Integer = 0) As Boolean
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' GastID im Raster per Merker finden und Focus drauf emstellen.
        ' ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        GetRasterZurGastID = False
        Dim x As Integer
        Dim y As Integer

        For y = AbY To mAnzZimmerImRaster - 1

            For x = Abx To mAnzTageImRaster - 1
                If arMatrix(y, x).GastID = GastID Then
                    mFocusPosX = x
                    mFocusPosY = y
                    GetRasterZurGastID = True
                    ' Setting y to the row count makes Next y exceed the bound, so together with
                    ' Exit For this ends both loops after the first hit.
                    y = mAnzZimmerImRaster
                    Exit For
                End If
            Next x
            ' The start column applies only to the first row searched; every later row is scanned
            ' from column 0.
            Abx = 0
        Next y

    End Function
#End Region

    ''' <summary>
    ''' Positions the form just below the application bar and to the right of FrmBackLeiste when
    ''' that bar is visible. In full-screen mode the form fills the remaining height. Otherwise the
    ''' height is derived from the number of visible rooms.
    ''' </summary>
    Private Sub Platzierung()

        Dim HeightRaster As Integer
        Dim RasterHoehe As Integer
        Dim Bildschirm As Rectangle = Screen.GetWorkingArea(Bildschirm)

        ' In this branch the height always takes the whole space left below the application bar,
        ' whatever the room count.
        If cfgVollBild Then

            ' '''''''''''''''''''''''''''''''''''''''''
            ' VollbildModus
            ' '''''''''''''''''''''''''''''''''''''''''

            With Me
                If gbl_Vollbild Then

                    .Top = gbl_ApplTop + gbl_ApplHight
                    .Height = Bildschirm.Height - gbl_ApplHight
                    If FrmBackLeiste.Visible Then
                        .Width = Bildschirm.Width - FrmBackLeiste.Width
                        .Left = FrmBackLeiste.Width
                    Else
                        .Left = gbl_ApplLeft
                        Me.Width = Bildschirm.Width
                    End If

                Else
                    .Top = gbl_ApplTop + gbl_ApplHight
                    .Height = gbl_WindowH - gbl_ApplHight

                    If FrmBackLeiste.Visible Then
                        .Width = gbl_WindowW - FrmBackLeiste.Width
                        .Left = FrmBackLeiste.Left + FrmBackLeiste.Width
                    Else
                        .Left = gbl_ApplLeft
                        Me.Width = gbl_WindowW
                    End If
                End If
            End With


        Else

            ' """"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
            ' Raster variert
            ' """"""""""""""""""""""""""""""""""""""""""""""""""""""""""""""
            If gbl_Vollbild Then
                HeightRaster = Bildschirm.Height - gbl_ApplHight
            Else
                HeightRaster = gbl_WindowH - gbl_ApplHight
            End If

            ' Grösse anpassen wegen zuwenig Zimmer im Bestand

            Dim Zimmeranz As Integer = Blog.Zimmer.GetZimmerZahlReal

            ' Shows no more room rows than the inventory actually has, which also feeds the height
            ' formula below.
            If mAnzZimmerImRaster > Zimmeranz Then mAnzZimmerImRaster = Zimmeranz

            ' Example: 10 rooms give 245 + 10*35 = 595 px. That value is then capped by the
            ' available height and raised to at least 280.
            RasterHoehe = 245 + mAnzZimmerImRaster * 35
            If HeightRaster > RasterHoehe Then HeightRaster = RasterHoehe
            If HeightRaster < 280 Then HeightRaster = 280

            With Me

                If gbl_Vollbild Then
                    .Top = gbl_ApplTop + gbl_ApplHight
                    ' This cap comes after the 280 floor, so on a very short screen the final
                    ' height can fall below 280.
                    If HeightRaster > Bildschirm.Height - gbl_ApplHight Then HeightRaster = Bildschirm.Height - gbl_ApplHight

                    If FrmBackLeiste.Visible Then
                        .Width = Bildschirm.Width - FrmBackLeiste.Width
                        .Left = gbl_ApplLeft + FrmBackLeiste.Width
                    Else
                        .Left = gbl_ApplLeft
                        .Width = Bildschirm.Width
                    End If

                    .Height = HeightRaster
                Else

                    .Top = gbl_ApplTop + gbl_ApplHight

                    If HeightRaster > gbl_WindowH - gbl_ApplHight Then HeightRaster = gbl_WindowH - gbl_ApplHight
                    If FrmBackLeiste.Visible Then
                        .Width = gbl_WindowW - FrmBackLeiste.Width
                        .Left = FrmBackLeiste.Left + FrmBackLeiste.Width
                    Else
                        .Left = gbl_ApplLeft
                        Me.Width = gbl_WindowW
                    End If
                    .Height = HeightRaster
                End If

            End With

        End If
    End Sub

    ''' <summary>
    ''' Handles every grid navigation request. Date cases move mStartDatum and reload all data, room
    ''' cases move FirstRoomInRaster without reloading, and day-count cases resize the grid and
    ''' reload. Ib blocks reentry while a request is running.
    ''' </summary>
    Private Sub Navigationen(ByVal Art As Nav, _
   Optional ByVal Anzahl As Integer = 0, Optional ByVal ZimmerNr As Integer = 0)

        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Alle Navigations Vorgäng aus der Matrix
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        If mNeuZeichnenInArbeit Then Exit Sub
        ' Ib is set only after the redraw check passes, so a call rejected because a redraw is in
        ' progress leaves Ib untouched.
        If Ib = True Then Exit Sub
        Ib = True
        Dim NeuZeichnen As Boolean = True

        Select Case Art
            Case Nav.Monat
                mStartDatum = DateAdd(DateInterval.Month, Anzahl, mStartDatum.Date)
                LadeAlleDaten()
            Case Nav.Tag
                mStartDatum = DateAdd(DateInterval.Day, Anzahl, mStartDatum.Date)
                LadeAlleDaten()
            Case Nav.Woche
                ' Anzahl is counted in days here, as in Nav.Tag, so the caller decides the week
                ' length.
                mStartDatum = DateAdd(DateInterval.Day, Anzahl, mStartDatum.Date)
                LadeAlleDaten()
            Case Nav.ZumDatum
                mStartDatum = CalendarNavigate1.Value
                LadeAlleDaten()
            Case Nav.Heute

                ' Puts the working date in column cfgTagVor. For example, with cfgTagVor=2 the
                ' working date appears in the third column.
                mStartDatum = DateAdd(DateInterval.Day, -cfgTagVor, Cnf.Arbeitsdatum)
                LadeAlleDaten()
            Case Nav.ZumZimmer
                'Sucht die Nummer in der Raumliste

                If ZimmerNr <> 0 Then

                    ' Keeps the previous first row so that an unchanged result can skip the
                    ' redraw.
                    Dim tmpAnz As Integer = FirstRoomInRaster
                    Dim res As clsZimmer
                    Dim tmp1 As String = ZimmerNr.ToString
                    Dim tmp2 As String = ZimmerNr.ToString
                    Dim cZimmer As Integer = 0
                    ' Counts the dtZim entries that come before the requested room, which gives
                    ' its row index. Without the waiting-list setting, entries whose number is 0
                    ' or less are neither matched nor counted.
                    For Each res In dtZim
                        Dim Zimmer As String = res.ZimmerNr.ToString
                        ' Implicit conversion of the room label to Integer, used only for the
                        ' positive-number test below.
                        Dim tmp As Integer = Zimmer
                        If cfgWartezimmer Then
                            If Zimmer = tmp1 Then
                                Exit For
                            End If

                            cZimmer += 1
                        Else
                            If tmp > 0 Then
                                If Zimmer = tmp1 Then
                                    Exit For
                                End If
                                cZimmer += 1
                            End If

                        End If

                    Next

                    ' When the room is not found, cZimmer ends at the number of counted entries,
                    ' and the clamp below then shows the last page.
                    If cZimmer > -1 Then
                        FirstRoomInRaster = cZimmer

                        ' Keeps a full page visible. For example, with 50 rooms, 20 visible rows
                        ' and target index 45, the first row becomes 30.
                        If FirstRoomInRaster + mAnzZimmerImRaster > mAnzRooms Then
                            FirstRoomInRaster = mAnzRooms - mAnzZimmerImRaster
                        End If
                        ' Catches the negative value the clamp above produces when there are fewer
                        ' rooms than visible rows.
                        If FirstRoomInRaster <= 0 Then FirstRoomInRaster = 0

                        If tmpAnz = FirstRoomInRaster Then NeuZeichnen = False
                    End If

                End If


            ' Scrolls by Anzahl rows. The upper clamp applies only when scrolling forward, and the
            ' lower bound of 0 applies in both directions.
            Case Nav.Zimmer
                Dim tmpAnz As Integer = FirstRoomInRaster
                FirstRoomInRaster = FirstRoomInRaster + Anzahl
                If Anzahl > 0 Then
                    If FirstRoomInRaster + mAnzZimmerImRaster > mAnzRooms Then
                        FirstRoomInRaster = mAnzRooms - mAnzZimmerImRaster
                    End If
                    If FirstRoomInRaster <= 0 Then FirstRoomInRaster = 0
                Else
                    If FirstRoomInRaster <= 0 Then FirstRoomInRaster = 0
                End If

                If tmpAnz = FirstRoomInRaster Then NeuZeichnen = False

            Case Nav.TageZahl
                ' TageZahl sets the visible day count and TagePlus adds to it. No range check is
                ' done here.
                mAnzTageImRaster = Anzahl
                LadeAlleDaten()

            Case Nav.TagePlus
                mAnzTageImRaster = mAnzTageImRaster + Anzahl
                LadeAlleDaten()

        End Select
        ' Only the room cases clear NeuZeichnen; every date case always redraws.
        If NeuZeichnen Then
            ' Layout is suspended while the grid and date header are rebuilt, so child controls
            ' are not laid out repeatedly.
            Me.SuspendLayout()

            ZeichneRasterUndDatum()

            Me.ResumeLayout()
        End If
        Ib = False
    End Sub

    ''' <summary>
    ''' Fills the info panel with details of the guest in the cell under the mouse. Negative
    ''' coordinates mean no cell and clear the panel. Coordinates are used directly as arMatrix(Y,
    ''' X), and an out-of-range index is caught and logged.
    ''' </summary>
    Private Sub SetzeInfoPanel(ByVal MousePosX As Integer, ByVal MousePosY As Integer)
        Dim MerkerID As Integer = 0

        ' Static Busy persists across calls and drops calls that arrive while one is still
        ' running.
        Static Busy As Boolean
        If mNeuZeichnenInArbeit Then Exit Sub
        If Busy = True Then Exit Sub
        Busy = True
        ' Error0 records the last step reached, and the handler writes it into both logs to locate
        ' the failing step.
        Dim Error0 As Integer = 1

        Panel1.SuspendLayout()
        Try
            Dim current_GastID As Integer
            Dim GastRes As String = ""
            Dim tmp1 As String = ""

            Dim InfoZeit As String
            Error0 = 2
            Dim tmpColor As Color = lblKurzname.BackColor
            Error0 = 3
            If (MousePosX > -1 And MousePosY > -1) Then
                current_GastID = arMatrix(MousePosY, MousePosX).GastID
            Else
                current_GastID = 0
            End If
            Error0 = 4
            ' Im holds the guest shown last, so the panel is rebuilt only when the mouse moves
            ' onto a different guest. Guest 0 clears the panel once.
            If current_GastID <> Im Then
                FoundGuestRow = DQ.GetGast(current_GastID)
                Error0 = 5
                Im = current_GastID
                ' All fields are reset first, so a guest that is missing or not found leaves an
                ' empty panel.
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
                lblZeit.BackColor = tmpColor
                lblOption.BackColor = tmpColor
                lblBemerkung.BackColor = tmpColor
                lblVerankert.Visible = False
                lblSaldoGast.Text = ""
                lblSaldoFirma.Text = ""
                lblGeburtstag.Visible = False
                lblSchnittpreis.Text = ""
                Error0 = 6
                If Not IsNothing(FoundGuestRow) Then

                    If current_GastID > 0 AndAlso DQ.GastGefunden Then
                        Error0 = 7
                        lblKurzname.Text = FoundGuestRow.Kurzname

                        ' Dates not later than MinDatum count as unset and leave the label empty.
                        If FoundGuestRow.Anreise > MinDatum Then lblAnreise.Text = FormatDateTime(FoundGuestRow.Anreise, DateFormat.ShortDate)
                        If FoundGuestRow.Abreise > MinDatum Then lblAbreise.Text = FormatDateTime(FoundGuestRow.Abreise, DateFormat.ShortDate)
                        Error0 = 8
                        lblVerankert.Visible = FoundGuestRow.Verankert
                        If FoundGuestRow.Optionsdatum > MinDatum Then
                            lblOption.Text = FormatDateTime(FoundGuestRow.Optionsdatum, DateFormat.ShortDate)
                            lblOption.BackColor = Color.Gold
                        End If


                        mInfozeile = FoundGuestRow.Infozeile
                        ' tmp1 is always "", so the info line is shown only when it is not empty.
                        If mInfozeile <> tmp1 Then

                            lblInfoZeile.Text = mInfozeile

                        End If
                        Error0 = 9
                        GastRes = FoundGuestRow.ReservierungsNr
                        lblResNr.Text = GastRes
                        lblBemerkung.Text = FoundGuestRow.Bemerkung

                        ' A non-empty remark is highlighted gold with black text. Otherwise the
                        ' original background returns, with white text.
                        If lblBemerkung.Text.Length > 0 Then
                            lblBemerkung.BackColor = Color.Gold
                            lblBemerkung.ForeColor = Color.Black
                        Else
                            lblBemerkung.BackColor = tmpColor
                            lblBemerkung.ForeColor = Color.White

                        End If
                        lblTelefon.Text = FoundGuestRow.Telefon


                        Error0 = 10
                        InfoZeit = FoundGuestRow.AnkunftZeit
                        ' The arrival time is highlighted only when the configured default time
                        ' has at least 5 characters and the guest has a different, non-empty time.
                        If Cnf.AnkunftsZeit.Length >= 5 Then

                            If InfoZeit <> "" And Cnf.AnkunftsZeit <> InfoZeit Then
                                lblZeit.BackColor = Color.Gold

                            Else
                                lblZeit.BackColor = tmpColor
                            End If
                        Else
                            lblZeit.BackColor = tmpColor
                        End If

                        Error0 = 11

                        If InfoZeit <> "" Then

                            ' Text that parses as a date is shown as a short time, and anything
                            ' else is shown as entered.
                            If IsDate(InfoZeit) Then
                                lblZeit.Text = (CDate(InfoZeit).ToShortTimeString)

                            Else
                                lblZeit.Text = InfoZeit
                            End If
                        Else
                            lblZeit.Text = ""
                        End If

                        Error0 = 12

                        lblSaldoGast.Text = FormatCurrency(FoundGuestRow.Saldo)
                        lblBesteller.Text = FoundGuestRow.KurznameBesteller
                        lblSaldoFirma.Text = FormatCurrency(FoundGuestRow.SaldoFirma)
                        lblGeburtstag.Visible = FoundGuestRow.Geburtstag
                        lblSchnittpreis.Text = FormatCurrency(FoundGuestRow.Schnittpreis)
                        Error0 = 13
                    End If
                End If
            End If
        Catch ex As Exception
            gbl_ErrorBehandelt = True
            Fl.SchreibArbeitsProtokoll("Es ist ein Fehler in ResiGo aufgetreten (SetzeInfoPanel; Error: " & CStr(Error0) & " )", 0, "")
            Fl.SchreibProblemLog("Fehler in SetzeInfoPanel; Error: " & CStr(Error0))
        End Try


        ' Runs after the Try block even when an exception was caught, so layout resumes and Busy
        ' is cleared.
        Panel1.ResumeLayout()
        Busy = False

    End Sub


    ''' <summary>
    ''' Lays out the sort buttons and the six event buttons from the current panel widths. The first
    ''' three sort buttons each get a fifth of picZimmer, and the fourth takes the remainder. For
    ''' example, width 233 gives 46, 46, 46 and 95.
    ''' </summary>
    Private Sub SortButtonsAnpassen()
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Skaliert die Sort- Buttons und die Merkmal Buttons
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim sPos As Point
        Dim sGr As Size
        Dim BreiteButtons As Integer = picZimmer.Width \ 5
        btmSortzimmer.Width = BreiteButtons
        btmSortkategorie.Width = BreiteButtons
        btmSortmerkmal.Width = BreiteButtons
        btmUmschaltNameMekmal.Width = picZimmer.Width - (btmSortkategorie.Width + btmSortmerkmal.Width + btmSortzimmer.Width)

        btmSortzimmer.Left = 0
        btmSortkategorie.Left = BreiteButtons
        btmSortmerkmal.Left = BreiteButtons * 2
        btmUmschaltNameMekmal.Left = BreiteButtons * 3

        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Ereignis Panel
        ' '''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Label3.Left = 0
        Label3.Width = picZimmer.Width

        Dim HHeight As Integer
        Dim ButtonWidht As Integer

        HHeight = PicEreignis.Height - 2
        ' Example: Label3 width 300 gives CInt(294/6)=49. The buttons start at 1, 50, 100, 150,
        ' 200 and 250, so the last one ends at 299.
        ButtonWidht = CInt((Label3.Width - 6) / 6)

        sGr = New Size(ButtonWidht, HHeight)
        Dim hoehe As Integer = lblInfo.Height + 1
        sPos = New Point(1, hoehe)

        sPos = New Point(1, hoehe)

        btmWarteliste.Size = sGr
        btmWarteliste.Location = sPos

        ' From the second button on, button k starts at k*(ButtonWidht+1), which leaves a 1 px gap
        ' between those buttons.
        sPos = New Point((ButtonWidht * 1) + 1, hoehe)
        btmWochemehr.Size = sGr
        btmWochemehr.Location = sPos

        sPos = New Point((ButtonWidht * 2) + 2, hoehe)
        btmWochekleiner.Size = sGr
        btmWochekleiner.Location = sPos

        sPos = New Point((ButtonWidht * 3) + 3, hoehe)
        btmPrint.Size = sGr
        btmPrint.Location = sPos

        sPos = New Point((ButtonWidht * 4) + 4, hoehe)
        btmSuchGast.Size = sGr
        btmSuchGast.Location = sPos

        sPos = New Point((ButtonWidht * 5) + 5, hoehe)
        btmClose.Size = sGr
        btmClose.Location = sPos
    End Sub
    ''' <summary>
    ''' Copies the layout settings from lay into the cfg fields, then applies the sort button
    ''' labels, the room column width and the background images.
    ''' </summary>
    Private Sub ConfigurationSetzen()
        Dim svar As Integer
        With lay
            cfgVollBild = .Vollbildmodus
            mAnzTageImRaster = .AnzahlSichtbareTage
            mAnzZimmerImRaster = .AnzahlSichtbareZimmer
            ' Keeps the configured room count, because Platzierung may lower mAnzZimmerImRaster to
            ' the real number of rooms.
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

        ' Only sort modes 0 and 1 change button texts; the active sort button shows one of two
        ' labels chosen by mSortierrichtung. Other modes leave the texts as they are.
        Select Case cfgZimSort
            Case 0
                btmSortmerkmal.Text = ""
                btmSortkategorie.Text = ""
                If mSortierrichtung Then
                    btmSortzimmer.Text = "K"
                Else
                    btmSortzimmer.Text = "J"
                End If

            Case 1
                btmSortzimmer.Text = ""
                btmSortmerkmal.Text = ""
                If mSortierrichtung Then
                    btmSortkategorie.Text = "K"
                Else
                    btmSortkategorie.Text = "J"
                End If

        End Select
        Splitter.Width = 5
        ' cfgBreite is used as a divisor, so it is raised to at least 1 to rule out a division by
        ' zero.
        If cfgBreite < 1 Then cfgBreite = 1

        ' Example: a form width of 1200 with cfgBreite 4 gives a 300 px room column. The column is
        ' never narrower than 220 px.
        picZimmer.Width = Me.Width \ cfgBreite
        If picZimmer.Width < 220 Then picZimmer.Width = 220

        SortButtonsAnpassen()

        lblToolbox.Visible = False

        Try
            If cfgHintergrundRaster <> "" Then
                If System.IO.File.Exists(cfgHintergrundRaster) Then
                    BackImage0 = System.Drawing.Image.FromFile(cfgHintergrundRaster)
                Else
                    ' When the configured path does not exist, only the file name is kept and
                    ' looked up in the Pictures folder under gbl_AppPfad. cfgHintergrundRaster
                    ' then keeps that new path.
                    svar = cfgHintergrundRaster.LastIndexOf("\")
                    If svar > 0 Then cfgHintergrundRaster = cfgHintergrundRaster.Substring(svar + 1)
                    cfgHintergrundRaster = gbl_AppPfad & "Pictures\" & cfgHintergrundRaster
                    If System.IO.File.Exists(cfgHintergrundRaster) Then
                        BackImage0 = System.Drawing.Image.FromFile(cfgHintergrundRaster)
                    Else
                        BackImage0 = Nothing
                    End If

                End If
            Else
                BackImage0 = Nothing
            End If
        Catch
            ' A load failure leaves the grid without a background and sets the global error flag
            ' instead of raising the error.
            BackImage0 = Nothing
            gbl_ErrorBehandelt = True
        End Try

        Try
            If cfgHintergrundZimmer <> "" Then
                If System.IO.File.Exists(cfgHintergrundZimmer) Then

                    BackImage1 = System.Drawing.Image.FromFile(cfgHintergrundZimmer)
                Else
                    ' Same fallback as for the grid image: the file name is looked up under
                    ' gbl_AppPfad Pictures.
                    svar = cfgHintergrundZimmer.LastIndexOf("\")
                    If svar > 0 Then cfgHintergrundZimmer = cfgHintergrundZimmer.Substring(svar + 1)

                    cfgHintergrundZimmer = gbl_AppPfad & "Pictures\" & cfgHintergrundZimmer
                    If System.IO.File.Exists(cfgHintergrundZimmer) Then
                        BackImage1 = System.Drawing.Image.FromFile(cfgHintergrundZimmer)
                    Else
                        BackImage1 = Nothing
                    End If

                End If
            Else
                BackImage1 = Nothing
            End If
        Catch
            BackImage1 = Nothing
            gbl_ErrorBehandelt = True
        End Try
    End Sub
    ''' <summary>
    ''' Draws the dashed selection frame with ControlPaint.DrawReversibleFrame, which inverts screen
    ''' pixels in screen coordinates. Drawing the same rectangle a second time erases it.
    ''' </summary>
    Private Sub DrawRubberBox()
        rubbervisible = True
        Dim rect As New Rectangle(rubberpos, rubbersize)
        ControlPaint.DrawReversibleFrame(rect, Drawing.Color.White, System.Windows.Forms.FrameStyle.Dashed)


    End Sub
    Private Sub RemoveRubberBox()
        ' Erasing works only if rubberpos and rubbersize are still what they were at draw time, so
        ' callers must remove the frame before changing either. The flag prevents a second
        ' inversion that would redraw it.
        If rubbervisible Then
            Dim rect As New Rectangle(rubberpos, rubbersize)
            ControlPaint.DrawReversibleFrame(rect, Drawing.Color.White, System.Windows.Forms.FrameStyle.Dashed)


        End If
        rubbervisible = False
    End Sub
    ''' <summary>
    ''' Stops the selection frame completely: the timer is disabled first, then the frame is erased
    ''' and the box is marked inactive.
    ''' </summary>
    Private Sub VernichteRubberbox()
        rubbertimer = False
        TimerRubberBox.Enabled = False
        RemoveRubberBox()
        rubberboxAktiv = False
    End Sub

    ''' <summary>
    ''' Opens the guest info window for positive IDs only. The tool box is switched to info mode,
    ''' and the window is placed near the top-right corner of this form, 10 px in from the right
    ''' edge and 5 px below the top.
    ''' </summary>
    Private Sub GastinfoFensterOpen(ByVal GastID As Integer)
        If GastID > 0 Then
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ZeigToolbox(ToolBoxArten.InfoFenster)
            GinfoFenster = New CFrmBLPGastinfo
            With GinfoFenster
                .StartPosition = FormStartPosition.Manual
                .Left = Me.Left + Me.Width - .Width - 10
                .Top = Me.Top + 5
                .ZeigGastInfo(GastID)
                GastInfoFensterAktiv = True

            End With
        End If
    End Sub



    ''' <summary>
    ''' Reverses GastinfoFensterOpen: blinking stops, the window is closed if one exists, the tool
    ''' box is removed and the active flag is cleared.
    ''' </summary>
    Private Sub GastinfoFensterClose()
        BlinkStop()
        If Not IsNothing(GinfoFenster) Then GinfoFenster.Close()

        KillToolBox()
        GastInfoFensterAktiv = False

    End Sub
    Private Sub btmClose_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmClose.Click
        ' Fensterverwaltung is called with this form before it closes.
        Fensterverwaltung(Me, False)
        Me.Close()
    End Sub


    ''' <summary>
    ''' Prints through a new PrintDocument, whose Print call runs its print events before returning.
    ''' Id blocks a second print while one is running.
    ''' </summary>
    Private Sub DruckeZimmerspiegel()
        If Id = True Then Exit Sub
        Id = True


        Try
            pdoc = New Printing.PrintDocument
            pdoc.Print()
            pdoc.Dispose()
        Catch
            'Drucker Fehler
            Mel.Message(61)
            gbl_ErrorBehandelt = True
            Id = False

        End Try

        Id = False

    End Sub

End Class
