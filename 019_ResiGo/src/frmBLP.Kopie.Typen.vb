' Partial piece of the room-plan form that holds its private record types and a set of event
' handlers. The handlers print the grid images onto one page, show the stored marks and the
' toolbox again after the form moves, and navigate by calendar date. They also find a guest and
' jump to and mark them, blink a message in the info label, open the phone-call window for a
' marked guest, and paint a gradient background. Shared form state, above all the mark list
' MRahmen and the active toolbox kind, connects these handlers. Several handlers guard against
' re-entry with a Static SubBusy flag that is set on entry and cleared before each normal return.
Partial Friend Class frmBLP
    Inherits System.Windows.Forms.Form
#Region "TypeDeclarations"

    Private Structure ERE
        Dim Ereignis As String
        Dim Farbe As Integer
        Dim Font As Font
    End Structure

    Private Enum GZustand
        Reserviert = 0
        ImHaus = 1
        NowShow = 2
        Abgereist = 3
    End Enum

    Private Structure GuestInfo
        Dim Zustand As frmBLP.GZustand
        Dim Verankert As Boolean
        Dim Optionen As Boolean
        Dim Bemerkung As Boolean
        Dim Gesperrt As Boolean
        Dim Geburtstag As Boolean
        Dim SaldoGast As Boolean
        Dim SaldoFirma As Boolean
        Dim FrameColor As Integer
    End Structure

    ''' <summary>
    ''' One mark on the grid as kept in MRahmen; Rahmen is the cursor control drawn for it, and
    ''' TelfonAnzeige finds a mark by comparing this reference with the clicked object.
    ''' </summary>
    Friend Structure MarkierungsMerker
        Dim Typ As Integer
        Dim Rahmen As FrmBLPCursor
        Dim GastID As Integer
        Dim Zimmer As String
        Dim Von As Date
        Dim Bis As Date
        Dim AnStaus As Boolean
        Dim AbStatus As Boolean
        Dim Personen As Integer
    End Structure

    Private Structure MxCell
        Dim GastID As Integer
        Dim Kv As Integer
        Dim Gn As Integer
        Dim AnreisStatus As Boolean
        Dim AbreisStatus As Boolean
        Dim AnzPersonen As Integer
    End Structure


    Private Enum CurPos
        TagMinus = 0
        TagPlus = 1
        ZimPlus = 2
        ZimMinus = 3
        PosStart = 4
        PosEnd = 5
    End Enum

    ''' <summary>
    ''' Keine is -1 so that a test of ToolboxAktiv &gt; -1 means some toolbox is open; the following
    ''' members count on from -1 (RubberBoxen 0 up to Zimmer 3), while InfoFenster jumps to 9.
    ''' </summary>
    Private Enum ToolBoxArten
        Keine = -1
        RubberBoxen
        Gastmarkierung
        Bewegen
        Zimmer
        InfoFenster = 9
    End Enum


#End Region

#Region "Verschieden"
    ''' <summary>
    ''' Each image is drawn with three points (upper-left, upper-right, lower-left), so it is turned
    ''' a quarter turn on the page: its top edge runs down the page along x=700 and its height is
    ''' spread leftwards towards PicH.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage
        Dim yDatum As String
        Dim Pc As Point()
        Dim PicH As Integer
        Dim IF_image As Image
        Dim Font2 As Font
        Dim Brush2 As Brush
        Dim DatPosTxt() As Point
        Dim sf As StringFormat
        Dim LH() As Point

        yDatum = mStartDatum.Year.ToString
        Font2 = cfgDatumFont
        Brush2 = New SolidBrush(cfgDatumFontColor)
        sf = New StringFormat
        sf.FormatFlags = StringFormatFlags.DirectionVertical

        e.Graphics.DrawString(yDatum, Font2, Brush2, 710, 50, sf)
        Brush2.Dispose()
        sf.Dispose()

        ' The grid band grows with the room count and its left edge is held at 50 or more: 10
        ' rooms give 650-300=350, so the band spans x 350 to 700, while 25 rooms give -100, which
        ' is raised to 50.
        PicH = 650 - (mAnzZimmerImRaster * 30)
        If PicH < 50 Then PicH = 50

        IF_image = PicZimTag.Image
        LH = {New Point(700, 250), New Point(700, 1100), New Point(PicH, 250)}
        e.Graphics.DrawImage(IF_image, LH)

        IF_image = picZimmer.Image
        ' The room-name strip sits above the grid (y 50 to 245) and shares its left edge, moved 2
        ' further left.
        DatPosTxt = {New Point(700, 50), New Point(700, 245), New Point(PicH - 2, 50)}
        e.Graphics.DrawImage(IF_image, DatPosTxt)

        IF_image = PicDatum.Image
        ' The date strip and the event strip are each 30 wide, placed side by side to the right of
        ' the grid at x 700-730 and 730-760.
        Pc = {New Point(730, 250), New Point(730, 1093), New Point(700, 250)}
        e.Graphics.DrawImage(IF_image, Pc)

        IF_image = PicEreignis.Image
        Pc = {New Point(760, 250), New Point(760, 1093), New Point(730, 250)}
        e.Graphics.DrawImage(IF_image, Pc)

        e.HasMorePages = False
    End Sub

    Private Sub btmPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmPrint.Click
        Static SubBusy As Boolean
        If SubBusy Then Exit Sub
        SubBusy = True

        DruckeZimmerspiegel()
        SubBusy = False
    End Sub

    Private Sub frmBLP_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        Static SubBusy As Boolean
        If SubBusy Then Exit Sub
        SubBusy = True

        If Me.WindowState <> FormWindowState.Minimized And Me.Visible = True Then
            If Not FunktionStop AndAlso MRahmen.Count > 0 Then
                Dim x As New MarkierungsMerker
                For Each x In MRahmen
                    ShowMarkierung(x)
                Next
            End If
            If ToolboxAktiv > -1 Then ZeigToolbox(ToolboxAktiv)

        End If
        SubBusy = False
    End Sub

    Private Sub CalendarNavigate1_ValueCanget(ByVal NewDate As Date) Handles CalendarNavigate1.ValueCanget
        Static SubBusy As Boolean
        If SubBusy Then Exit Sub
        SubBusy = True
        ' A redraw in progress is skipped, and the flag is cleared first so that later calls are
        ' not blocked.
        If mNeuZeichnenInArbeit Then SubBusy = False : Exit Sub

        ' The bounds are strict, so a date exactly equal to MinDatum or MaxDatum causes no
        ' navigation.
        If NewDate < MaxDatum And NewDate > MinDatum Then
            Navigationen(Nav.ZumDatum, 0, 0)
        End If

        SubBusy = False
    End Sub
#End Region


#Region "Anzeigeliste mit ZimCod erzeugen"

    Private Sub PicZimTag_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicZimTag.MouseLeave
        SetzeInfoPanel(-1, -1)
    End Sub

    Private Sub btmSuchGast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btmSuchGast.Click
        Static SubBusy As Boolean

        If SubBusy Then Exit Sub
        SubBusy = True
        Dim SuchGast As New FrmGastSuche
        Dim GastID As Integer

        ' A result of 0 or less means no guest was chosen, and then nothing else happens.
        GastID = SuchGast.StarteGastSuche(True)
        SuchGast.Close() : If Not SuchGast Is Nothing Then SuchGast = Nothing

        Dim DatumInListe As Boolean = False
        If GastID > 0 Then
            Dim FGast As New ClsGast(GastID)

            If FGast.GastArt = Gastarten.Gast Then
                CalendarNavigate1.Value = FGast.Anreise
                Dim MerkZ As String = FGast.AktuellesZimmer
                ' A room containing "#" turns on the waiting-room rows, which are loaded and drawn
                ' before navigating; the "#" is swapped for "-" so that, for example, "#3" becomes
                ' "-3" and CInt gives -3.
                If MerkZ.IndexOf("#") > -1 Then
                    MerkZ = MerkZ.Replace("#", "-")
                    cfgWartezimmer = True
                    Me.SuspendLayout()
                    LadeAlleDaten()
                    ZeichneRasterUndDatum()
                    Me.ResumeLayout()
                End If
                Navigationen(Nav.ZumZimmer, 0, CInt(MerkZ))

                FoundGuestRow = DQ.GetGast(GastID)
                If DQ.GastGefunden Then DatumInListe = True
                If DatumInListe Then
                    ' KeineGastmarkierung suppresses marking once: it is reset here and no mark is
                    ' created.
                    If KeineGastmarkierung Then
                        KeineGastmarkierung = False
                        SubBusy = False
                        Exit Sub
                    End If
                    If FunktionStop Then SubBusy = False : Exit Sub
                    If GastInfoFensterAktiv Then GastinfoFensterClose()

                    ' The guest is recorded as marked and the toolbox is shown only when the mark
                    ' was actually created.
                    If CreateGastMarkierung(GastID, 0) Then
                        mAktuellMarkierteGastID = GastID
                        ZeigToolbox(ToolBoxArten.Gastmarkierung)
                    End If
                End If

            End If

        End If

        SubBusy = False
    End Sub

    ''' <summary>
    ''' Each tick of 250 ms toggles the label text; BlinkTimer_Tick stops after 8 ticks, about two
    ''' seconds, leaving the message visible.
    ''' </summary>
    Friend Sub Flash()
        BlinkTimer.Interval = 250
        BlinkTimer.Enabled = True
    End Sub

    Private Sub BlinkTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlinkTimer.Tick
        Static BlinkZaehler As Integer
        Static BlinkAn As Boolean
        ' Trace: tick 1 blanks the label, tick 2 shows the message, and so on; tick 8 resets the
        ' counter and state and stops the timer with the message shown.
        BlinkZaehler += 1
        If BlinkAn Then
            BlinkAn = False
            lblInfo.Text = ">> " & MelTxt(5) & " <<"
        Else
            BlinkAn = True
            lblInfo.Text = ""
        End If
        If BlinkZaehler = 8 Then
            BlinkTimer.Enabled = False
            BlinkZaehler = 0
            BlinkAn = False
            lblInfo.Text = ">> " & MelTxt(5) & " <<"
        End If
    End Sub

    Private Sub frmBLP_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        BlinkStop()
    End Sub
    Private Sub BlinkStop()
        BlinkTimer.Enabled = False
        lblInfo.Text = ""
    End Sub

#End Region


    ''' <summary>
    ''' The mark is found by reference equality on Rahmen; if none matches, GastID stays 0, which
    ''' reads as False, and no window opens.
    ''' </summary>
    Private Sub TelfonAnzeige(ByVal obj As Object)
        Dim GastID As Integer
        For Each x As MarkierungsMerker In MRahmen
            If x.Rahmen Is obj Then
                GastID = x.GastID : Exit For
            End If
        Next
        If GastID Then ZeigeTelefonFenster(GastID)
    End Sub
    Private Sub ZeigeTelefonFenster(Optional ByVal GastID As Integer = 0)
        Static SubBusy As Boolean
        If SubBusy Then Exit Sub
        SubBusy = True

        ' With no guest given, the first mark that has a non-zero guest ID is used.
        If GastID = 0 AndAlso MRahmen.Count > 0 Then
            Dim x As New MarkierungsMerker
            For Each x In MRahmen
                If x.GastID Then GastID = x.GastID : Exit For
            Next
        End If

        If GastID Then
            ' Marks and toolbox are removed before the modal window opens, so none stay on screen
            ' while it is shown; the window without a guest (ID 0) keeps them.
            KillMarkierungen()
            KillToolBox()
            Cursor.Current = Cursors.WaitCursor

            Dim Telefonate As New FrmTelefonate
            Telefonate.StarteTelefonModal(GastID)

        Else
            Cursor.Current = Cursors.WaitCursor

            Dim Telefonate As New FrmTelefonate
            Telefonate.StarteTelefonModal(0)
        End If
        SubBusy = False
    End Sub

    Private Sub picZimmer_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles picZimmer.SizeChanged
        ' The room column is capped at half the form width using integer division, e.g. a form
        ' 1001 wide caps it at 500.
        If picZimmer.Width > (Width \ 2) Then
            picZimmer.Width = Width \ 2
        End If
    End Sub

    Private Sub frmBLP_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Me.ForeColor = lay.ForeColorTool
        Dim rec As New Rectangle(0, 0, Width, Height)
        ' The gradient covers the form's full outer width and height; Panel1 takes the second
        ' gradient colour so it matches the background.
        Dim linBrush As New Drawing2D.LinearGradientBrush(rec, lay.BackColor1Tool, lay.BackColor2Tool, lay.VerlaufToolBack)

        e.Graphics.FillRectangle(linBrush, rec)
        linBrush.Dispose()
        Panel1.BackColor = lay.BackColor2Tool
        Panel1.Refresh()
    End Sub


End Class
