' What the other copies of the room plan (frmBLP.Kopie.*.vb and SyreRio/FrmBLP*.vb, which stay out
' of the build) alone add to FrmBLP: the settings and working fields, the constructor, the event and
' guest drawing routines (from frmBLP.Kopie.Felder.vb and frmBLP.Kopie.Zeichnen.vb) and the form's
' keyboard, activation, waiting-list and closing handlers (from SyreRio/frmBLP.ctrl.vb).
Partial Public Class FrmBLP

    ''' <summary>MarkierungsMerker.Typ: 0 marks free rooms (the rubber box), 1 a guest, 2 a stay being moved.</summary>
    Friend Enum MarkierungsTyp
        ZimmerMark = 0
    End Enum

	' hier beginen die Konfigurationseinstellungen
	Dim cfgTagVor As Integer = 2
	Dim cfgBreite As Integer = 6
	''' <summary>
	''' When True, event bars are shifted left by half a column (RW \ 2 plus one pixel), and the day
	''' loops in ZeichneEreignisse run to mAnzTageImRaster instead of mAnzTageImRaster - 1, which
	''' adds one column.
	''' </summary>
	Dim cfgHalbtag As Boolean = False
	Dim cfgVollBild As Boolean = False
	Dim cfgZimSort As Integer = 0
	Dim cfgFeiertag As Boolean = True

	Dim cfgHeuteColor As Color = New Color
	Dim cfgDatumColor As Color = New Color
	Dim cfgDatumFont As Font
	Dim cfgDatumFontColor As Color = New Color
	Dim cfgWoEndColor As Color = New Color
	Dim cfgWoEndFontColor As Color = New Color
	Dim cfgWoEndFont As Font
	Dim cfgMatrixBackColor As Color = New Color

	Dim cfgZimmerFont As Font
	Dim cfgZimmerFontColor As Color
	' Farbe für die Zimmer
	Dim cfgZimmerBackColor As Color

	Dim cfgZimmerSchutzigColor As Color
	Dim cfgZimmerDopFont As Font
	Dim cfgZimmerDopFontColor As Color

	Dim cfgHintergrundZimmer As String
	Dim cfgHintergrundRaster As String

	Dim zPosY As Integer

	''' <summary>
	''' The constructor sets this True again before InitializeComponent, so it is already True while
	''' the designer code builds the controls.
	''' </summary>
	Dim mNeuZeichnenInArbeit As Boolean = True
	Dim mSortierrichtung As Boolean

	Dim mAnzEreinisse As Integer = 0
	' Ereignisspeicher (kein richtiger Speicher, sondern staic Klasse
	Dim mAnzRooms As Integer = 0
	'Zimmeranzahl (kein richtiger Speicher, sondern staic Klasse

	Dim SchriftGroesseBestimmt As Boolean = False
	Dim SofortRaus As Boolean = False
	Dim MerkmalAnzeige As Boolean = True
	'Toolbox
	Dim LastMouseButton As MouseButtons
	' welcher Gast wird ind der ginfo angezeigt
	Dim GastInfoFensterAktiv As Boolean
	'Die ginfo ist aktiv
	'Welches Toolboxtolle ist gerade Aktiv
	''' <summary>
	''' This starts as an empty string, while the two fields above start as Nothing. VB's = treats
	''' Nothing and "" as equal, but calling a String member on the two Nothing fields throws.
	''' </summary>

	Dim KeineGastmarkierung As Boolean = False

	Dim bmZimTag As Bitmap
	Dim bmZimmer As Bitmap
	Dim grZimmer As Graphics
	Dim bmDatum As Bitmap
	Dim grDatum As Graphics
	Dim bmFreieZimmer As Bitmap
	Dim grFreieZimmer As Graphics
	''' <summary>
	''' grEvent is the surface ZeichneEreignis fills, frames and writes on, so it must be set before
	''' ZeichneEreignisse draws anything; calling it on Nothing throws.
	''' </summary>
	Dim bmEvent As Bitmap
	Dim grEvent As Graphics

	Dim BackImage0 As Image = Nothing
	Dim BackImage1 As Image = Nothing

	' erzeugen der Views für die DATEN
	''' <summary>
	''' These lists are Nothing until they are loaded, so a For Each over them before that throws.
	''' </summary>
	Dim dtZim As List(Of clsZimmer)
	Dim dtGast As List(Of ClsGäste)
	''' <summary>
	''' Overwritten by every ZeichneGastZimmer call, so after a redraw it holds what the call for
	''' the last room returned.
	''' </summary>
	Dim dtMatrix As List(Of clsMatrix)
	''' <summary>
	''' ZeichneEreignisse reads this list in list order, so when events overlap, the one that comes
	''' first claims the day in the first event row.
	''' </summary>
	Dim dtEvents As List(Of ClsEreignis)

	'Rubberbox
	Dim rubbervisible As Boolean
	Dim rubberpos As Point
	Dim rubbertimer As Boolean
	Dim rubberboxAktiv As Boolean

	'Objekt Fenster, welche die Toolbox dirstellt

	Dim FTag As ClsFeiertag = New ClsFeiertag
	Dim RechteMausTaste As Boolean
	Dim MittlereMausTaste As Boolean

	Dim RettAnzZimmerImRaster As Integer = 0

	''' <summary>
	''' When True at closing, the column ratio and the visible day count are written into lay and
	''' saved under lay.ZimmerspiegelName.
	''' </summary>
	Dim mLayoutChange As Boolean
	''' <summary>
	''' VB array bounds are upper bounds, so MxCell(0, 0) makes one cell rather than none, and the
	''' field is never Nothing before the grid is sized.
	''' </summary>
	''' <summary>
	''' Like arMatrix, this starts with a single element at index 0, not as Nothing.
	''' </summary>

	' Diese Listen dienen der schnelleren Ermittlung von Row Nummern über Name und Nummer
	Dim arZimmerImRaster() As String

	' als RahmenParameter für die gruppentafel wird die maske festgehlaten


	'Wichtig für den Windows Form-Designer.
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' mNeuZeichnenInArbeit is set before InitializeComponent, so any handler reached while the
	''' controls are created already sees it True.
	''' </summary>
	Friend Sub New()
		mNeuZeichnenInArbeit = True
		InitializeComponent()
	End Sub

	''' <summary>
	''' The components container is disposed only on an explicit Dispose, not from the finalizer;
	''' the base form then releases its own controls and handle.
	''' </summary>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

    ''' <summary>
    ''' Spreads the events over the visible days in up to two rows, then merges equal neighbouring
    ''' days into bars. Pass 0 gives each day to the first event that covers it (date range and
    ''' weekday flag). If a later event meets a day that is already taken, Doppel is set, and pass 1
    ''' puts events whose text differs from row one into the still empty days of row two.
    ''' ZeichneEreignis then draws row one with Zeile 1 and row two with Zeile 2.
    ''' </summary>
    Private Sub ZeichneEreignisse()

        Dim Ereignis As String
        Dim EreignisOld As String
        Dim FarbeS As Integer
        Dim EFont As Font
        Dim Doppel As Boolean
        Dim DoppelAnz As Integer
        ' Each row has one slot per day column plus one (upper bound mAnzTageImRaster), because
        ' the half-day layout's loops run up to that bound.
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

        Ereignis = ""
        EreignisOld = ""
        Doppel = False
        BlftagSchonBeschrieben = False
        Blf = 0

        ' Blf counts the passes. Pass 0 fills ArPrint; pass 1 fills ArPrint2, and the line below
        ' skips it unless pass 0 found a clash.
        Do

            If Blf = 1 And Doppel = False Then Exit Do

            For Each EventData As ClsEreignis In dtEvents

                Ereignis = EventData.Ereignis
                StartDT = EventData.Von
                Bis = EventData.Bis
                FarbeS = EventData.Farbe
                FontNorm = Fl.CreateFontsyle(EventData.Font)

                ' Positive colour values are negated so the integer passed to Color.FromArgb has
                ' its top bit set, which puts at least 128 into the alpha byte; 0 and negative
                ' values pass unchanged.
                If FarbeS > 0 Then FarbeS = FarbeS * (-1)

                ' Anz is the last column index. For example, 14 visible days give columns 0 to 13,
                ' or 0 to 14 in the half-day layout.
                If cfgHalbtag Then Anz = mAnzTageImRaster Else Anz = mAnzTageImRaster - 1
                For i = 0 To Anz
                    Dim dtmo As Date = DateAdd("d", i, mStartDatum)

                    ' Both ends count: an event with Von equal to Bis still covers that one day.
                    If dtmo >= StartDT And dtmo <= Bis Then

                        'Which day are we on?
                        Wd = Weekday(dtmo, FirstDayOfWeek.Monday)

                        'Is the event applicable for this day?
                        Select Case Wd
                            ' Weekday with FirstDayOfWeek.Monday returns 1 for Monday up to 7 for
                            ' Sunday, so each Case reads that day's flag; a Saturday column, for
                            ' example, reads Sam.
                            Case 1 : Rc = EventData.Mon
                            Case 2 : Rc = EventData.Die
                            Case 3 : Rc = EventData.Mit
                            Case 4 : Rc = EventData.Don
                            Case 5 : Rc = EventData.Fre
                            Case 6 : Rc = EventData.Sam
                            Case 7 : Rc = EventData.Son

                        End Select

                        If Rc = True Then 'Yes, it is !

                            ' The first event to reach a free day keeps it. Any later event on a
                            ' taken day only sets Doppel, which starts the second pass.
                            If Blf = 0 Then

                                If ArPrint(i).Ereignis = "" Then
                                    ArPrint(i).Ereignis = Ereignis
                                    ArPrint(i).Farbe = FarbeS
                                    ArPrint(i).Font = FontNorm
                                    ' Records that at least one day got an event; without it
                                    ' nothing is drawn at all.
                                    BlftagSchonBeschrieben = True
                                Else
                                    Doppel = True
                                End If

                            Else
                                ' The comparison is by text, so an event with the same text as the
                                ' day's row-one entry is left out of row two, and each day keeps
                                ' the first other event found.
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

        ' ArPrint2 is only filled when a first-row day is taken, so this check covers both rows.
        If BlftagSchonBeschrieben Then

            Ereignis = ""

            FarbeW = 0
            EFont = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

            If cfgHalbtag Then Anz = mAnzTageImRaster Else Anz = mAnzTageImRaster - 1

            ' Builds runs. For example, a row of "", A, A, B, "" draws A from column 1 with length
            ' 2 (when B starts) and B from column 3 with length 1 (when the empty day follows).
            For i = 0 To Anz
                If EreignisOld <> ArPrint(i).Ereignis Then 'ein neuer Tag oder ew gibt es nicht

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

                    EreLen = EreLen + 1

                End If
            Next

            ' Draws the run that reaches the last column, since no later change of text closes it.
            If Ereignis <> "" Then

                ZeichneEreignis(Ereignis, StartPosX, EreLen, Doppel, 1, FarbeW, EFont)

            End If

            'Doppelt bel. formulieren
            If Doppel = True Then

                ' The run state is reset so that nothing from row one carries into row two.
                EreignisOld = ""
                Ereignis = ""
                StartPosX = 0
                EreLen = 0

                ' Builds bars from ArPrint2 and draws them with Zeile 2, the top half of the event
                ' strip.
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
    ''' Draws one bar: the fill is Farbe read as an ARGB integer, the frame is one white pixel and
    ''' the text is black, centred on both axes. Column and length in days are turned into pixels
    ''' with RW; the half-day layout moves the bar left by RW \ 2 + 1. A missing font falls back to
    ''' Arial 8.
    ''' </summary>
    Private Sub ZeichneEreignis(ByVal Text As String, ByVal StartPosX As Integer, ByVal Dauer As Integer, ByVal Doppel As Boolean, ByVal Zeile As Integer, ByVal Farbe As Integer, ByVal EFont As Font)

        Dim SchriftAusrichtung As New StringFormat
        Dim RectEreignis As Rectangle
        Dim RectEreignisF As RectangleF
        Dim x As Integer
        Dim FEreignis As New Pen(Color.White, 1)
        Dim BEreignis As SolidBrush
        Dim FontBrush As SolidBrush

        If EFont Is Nothing Then
            EFont = New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If

        Dim cFarbe As New Color
        cFarbe = Color.FromArgb(Farbe)

        BEreignis = New SolidBrush(cFarbe)

        Dim Hoehe As Integer

        ' Each row takes half the strip less one pixel. For example, a height of 41 gives 19, so
        ' Zeile 1 lies at y 19 and Zeile 2 at y 0.
        Hoehe = (PicEreignis.Height \ 2) - 1

        If Zeile = 1 Then
            x = Hoehe
        Else
            x = 0
        End If

        ' Turns the column into pixels. For example, with RW 20, column 3 and Dauer 2, the bar has
        ' x 60 and width 40, or x 49 in the half-day layout.
        StartPosX = StartPosX * RW

        If cfgHalbtag Then RectEreignis = New Rectangle((StartPosX - (RW \ 2)) - 1, x, Dauer * RW, Hoehe) Else RectEreignis = New Rectangle(StartPosX, x, Dauer * RW, Hoehe)
        grEvent.FillRectangle(BEreignis, RectEreignis)

        If cfgHalbtag Then RectEreignis = New Rectangle((StartPosX - (RW \ 2)) - 1, x, Dauer * RW, Hoehe) Else RectEreignis = New Rectangle(StartPosX, x, Dauer * RW, Hoehe)
        grEvent.DrawRectangle(FEreignis, RectEreignis)

        FontBrush = New SolidBrush(Color.Black)

        If cfgHalbtag Then RectEreignisF = New RectangleF((StartPosX - (RW \ 2)) - 1, x, Dauer * RW, Hoehe) Else RectEreignisF = New RectangleF(StartPosX, x, Dauer * RW, Hoehe)

        SchriftAusrichtung.Alignment = StringAlignment.Center
        SchriftAusrichtung.LineAlignment = StringAlignment.Center

        ' If DrawString fails with the event's font, the code sets gbl_ErrorBehandelt and retries
        ' once with Microsoft Sans Serif 8.25; a second failure goes up to the caller.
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
    ''' Loads the matrix rows of one room and copies the rows whose ZimmerNr matches. It walks them,
    ''' grouping consecutive days of the same guest into a stay, and hands each stay to
    ''' ZeichneGastZeilen with its pixel start, start column and day count. It returns the largest
    ''' positive line count among the stays and advances the ByRef MatrixZeile by one plus that
    ''' count.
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
        ' The room itself always takes one row, whether or not it has stays.
        MatrixZeile = MatrixZeile + 1

        dtMatrix = DQ.getBPLMatrixZimmer(mAnzTageImRaster, mStartDatum, Zimmer)

        MyDTArraySpez = New List(Of clsMatrix)

        For Each dt As clsMatrix In dtMatrix
            ' Zimmer has to be numeric text, since CInt converts it for this comparison.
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

        Max = MyDTArraySpez.Count

        If Max > 0 Then

            'Für jede Zeile
            For Index = 0 To Max - 1
                DataRow = MyDTArraySpez(Index)

                MxGID = DataRow.GastID
                MxDatum = DataRow.Datum

                ' The same guest again after a gap in dates (tmpOld is the day after the previous
                ' row) closes the old stay first. For example, guest 7 on the 1st and 2nd and
                ' again on the 5th: at the 5th tmpOld is the 3rd, so a two-day stay is drawn and a
                ' new one starts.
                If MxGID = AkGID And tmpOld <> MxDatum AndAlso AkGID > 0 Then 'Ausnahmesituation bei Wechsel ZK-GK, da sonst 2x eingetragen wird

                    tmpErgebnisZeilen = ZeichneGastZeilen(AkStartX, AkMatrixZeile, AkSP, AkGID, MatrixZeile, AkSpalte)

                    ' Keeps the largest positive count. For example, stays needing 1, 3 and 2
                    ' lines leave 3.
                    If ErgebnisZeilen = 0 Then
                        ErgebnisZeilen = tmpErgebnisZeilen
                    Else
                        If tmpErgebnisZeilen > 0 And tmpErgebnisZeilen > ErgebnisZeilen Then ErgebnisZeilen = tmpErgebnisZeilen
                    End If
                    AkGID = 0

                End If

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

                        ' Restarts arMxHelp with the stay's first day; later days are appended
                        ' below, so ZeichneGastZeilen gets the day-by-day data of exactly this
                        ' stay.
                        TagesdatenRetten(DataRow, True)

                        AkGID = MxGID
                        AkSpalte = GetZelleZumDatum(MxDatum)

                        AkStartX = AkSpalte * RW

                        AkSP = 1

                    End If

                Else
                    ' Appends the day and extends the stay's length AkSP by one.
                    TagesdatenRetten(DataRow, False)
                    AkSP = AkSP + 1
                End If

                ' The date the next row needs for the stay to continue without a gap.
                tmpOld = DateAdd(DateInterval.Day, 1, MxDatum)
            Next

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

        ' For example, MatrixZeile 4 on entry becomes 5 at the start, and with stays needing 2
        ' lines it leaves as 7.
        If ErgebnisZeilen > 0 Then MatrixZeile = MatrixZeile + ErgebnisZeilen

        ZeichneGastZimmer = ErgebnisZeilen

    End Function

    ''' <summary>
    ''' Keeps the per-day data of the stay being built in arMxHelp: Neu starts a fresh one-slot
    ''' array, otherwise the array grows by one with its contents kept. Six fields of R are then
    ''' copied into the last slot; R itself is only read.
    ''' </summary>
    Private Sub TagesdatenRetten(ByRef R As clsMatrix, ByVal Neu As Boolean)

        Dim As_ok As Integer
        Dim As_sp As Integer
        Dim As_pa As Integer

        ' For example, one Neu call and two appends leave upper bound 2 with the three days in
        ' order.
        If Neu = True Then
            As_ok = 0
            ReDim arMxHelp(As_ok)
        Else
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
    ''' Every activation puts the focus back on the PicZimTag grid.
    ''' </summary>
    Private Sub frmBelegungsplan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        PicZimTag.Focus()
    End Sub

    ''' <summary>
    ''' The rubber box is removed when focus leaves the form.
    ''' </summary>
    Private Sub frmBelegungsplan_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        VernichteRubberbox()
    End Sub

    ''' <summary>
    ''' The static noreentry flag, shared by every call on this method, drops keys that arrive while
    ''' an earlier key is still being handled; FunktionStop blocks all keys. The rubber box is
    ''' removed before every key.
    ''' </summary>
    Private Sub frmBelegungsplan_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Static noreentry As Boolean
        If FunktionStop = True Or noreentry Then Exit Sub

        noreentry = True
        Call VernichteRubberbox()
        If e.Alt = True And e.Control = True And e.KeyCode = Keys.L Then
            Call Mu.ViewFormControl(Me, Windows.Forms.Control.MousePosition.X, Windows.Forms.Control.MousePosition.Y)
        ElseIf e.Alt = True And e.Control = True And e.KeyCode = Keys.P Then
            ' printout
            DruckeZimmerspiegel()

        ElseIf e.Control = True And e.KeyCode = Keys.T Then
            ZeigeTelefonFenster(0)

        Else
            ' The arrow keys move by one day or one room; Escape clears the marks.
            Select Case e.KeyCode
                Case Keys.Left
                    Call Navigationen(Nav.Tag, -1, 0)
                Case Keys.Right
                    Call Navigationen(Nav.Tag, 1, 0)
                Case Keys.Up
                    Call Navigationen(Nav.Zimmer, -1, 0)
                Case Keys.Down
                    Call Navigationen(Nav.Zimmer, 1, 0)
                Case Keys.Escape
                    Call KillMarkierungen()
                Case Keys.PageDown
                    ' Pages by one room less than is visible, so one row stays in view. For
                    ' example, 12 visible rooms move by 11.
                    Call Navigationen(Nav.Zimmer, mAnzZimmerImRaster - 1, 0)
                Case Keys.PageUp
                    Call Navigationen(Nav.Zimmer, (mAnzZimmerImRaster - 1) * -1, 0)
            End Select
        End If
        noreentry = False
    End Sub

    ''' <summary>
    ''' Switches the waiting rooms on and off and reloads and redraws all data inside
    ''' SuspendLayout/ResumeLayout. A static flag blocks repeated clicks, and Finally releases it
    ''' even if loading throws.
    ''' </summary>
    Private Sub BtmWarteliste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmWarteliste.Click
        If FunktionStop = True Then Exit Sub
        Static noreentry As Boolean
        If noreentry = True Then Exit Sub
        noreentry = True
        Try
        ' Switching off also returns to the first room and clears the waiting-room data in
        ' Blog.Zimmer before reloading; switching on only reloads.
        If cfgWartezimmer = True Then
            cfgWartezimmer = False
            FirstRoomInRaster = 0
            Blog.Zimmer.ClearWaitRoom()
            Me.SuspendLayout()
            LadeAlleDaten()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        Else
            cfgWartezimmer = True
            Me.SuspendLayout()
            LadeAlleDaten()
            ZeichneRasterUndDatum()
            Me.ResumeLayout()
        End If
        Finally
            noreentry = False
        End Try
    End Sub

    Private Sub frmBLP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' The layout is saved only when mLayoutChange was set.
            If mLayoutChange Then
                ' Integer division gives a ratio, not a percentage. For example, a form 1000 wide
                ' and picZimmer 150 wide store 6.
                lay.BreiteZimmerspalteProzent = Me.Width \ picZimmer.Width
                Dim save_layout As String = lay.ZimmerspiegelName
                lay.AnzahlSichtbareTage = mAnzTageImRaster
                lay.Save(save_layout)
                mLayoutChange = False
            End If
        Catch
            ' An error while saving only sets gbl_ErrorBehandelt, so the form still closes.
            gbl_ErrorBehandelt = True
        End Try
    End Sub

End Class
