' Part of the FrmBLP room-chart form that holds its helper types and the handlers for printing,
' the telephone window, guest search, the blinking info label and repainting. The handlers share
' form state: MRahmen holds the current guest markings, ToolboxAktiv the toolbox on show, and
' FunktionStop and KeineGastmarkierung switch marking off. Several handlers guard themselves with
' a Static Boolean lock, so a call that arrives while the first still runs returns at once. Guest
' search first finds the guest, then navigates to the arrival date and room, then looks the guest
' up in DQ and finally marks them.
Imports System.Data.OleDb
Imports ResiGo.modResiStart
Imports System.Drawing.Drawing2D

Partial Public Class FrmBLP
    Inherits System.Windows.Forms.Form

#Region "Variablendefinitionen"

    '===================================================
    '                   VARIABLEN DEFINITIONEN
    '===================================================

    Private Enum ToolBoxArten
        ''' <summary>
        ''' ToolboxAktiv is compared with Keine when the form moves, so Keine means no toolbox is
        ''' redrawn.
        ''' </summary>
        Keine = -1
        RubberBoxen = 0
        Gastmarkierung = 1
        Bewegen = 2
        Zimmer = 3
        Abbruch = 4
        InfoFenster = 9
    End Enum

 
    Private Enum GZustand
        Reserviert
        ImHaus
        NowShow
        Abgereist
    End Enum

    Private Structure ERE
        Dim Ereignis As String
        Dim Farbe As Integer
        Dim Font As Font
    End Structure

    ''' <summary>
    ''' One entry of MRahmen: the FrmBLPCursor frame drawn for a marking, plus the guest and stay it
    ''' belongs to. GastID 0 means the frame carries no guest, and both TelfonAnzeige and
    ''' ZeigeTelefonFenster pass over such entries.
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
    Private Structure GuestInfo
        Public Zustand As GZustand
        Public Verankert As Boolean
        Public Optionen As Boolean
        Public Bemerkung As Boolean
        Public Gesperrt As Boolean
        Public Geburtstag As Boolean
        Public SaldoGast As Boolean
        Public SaldoFirma As Boolean
        Public FrameColor As Integer
    End Structure

    Private Structure MxCell

        Public GastID As Integer
        Public Kv As Integer
        Public Gn As Integer
        Public AnreisStatus As Boolean
        Public AbreisStatus As Boolean
        Public AnzPersonen As Integer
    End Structure

#End Region

#Region "Aktion-Methoden"

    '===================================================
    '   Aktionen, die an stelle des Struk. genutzt werden
    '===================================================

    Private Enum CurPos
        TagMinus
        TagPlus
        ZimPlus
        ZimMinus
        PosStart
        PosEnd
    End Enum

    ''' <summary>
    ''' Finds the guest behind a clicked marking frame by comparing obj by reference with each
    ''' MRahmen entry's Rahmen. The first match wins; if none matches, GastID stays 0 and no window
    ''' opens.
    ''' </summary>
    Private Sub TelfonAnzeige(ByVal obj As Object)

        'Gast aus Obj ermitteln
        Dim GastID As Integer

        Dim iUpr As MarkierungsMerker

        For Each iUpr In Me.MRahmen
            If iUpr.Rahmen Is obj Then
                GastID = iUpr.GastID
                Exit For
            End If
        Next

        If GastID <> 0 Then
            ZeigeTelefonFenster(GastID)
        End If


    End Sub

#End Region

    ''' <summary>
    ''' The Static lock lasts for the life of the form instance, so a call that arrives while an
    ''' earlier call is still inside StarteTelefonModal returns without doing anything.
    ''' </summary>
    Private Sub ZeigeTelefonFenster(Optional ByVal GastID As Integer = 0)

        '--------------------------------------------------------------------
        'Zeigt das Telefefonfenster 
        'ohne gast die UI alle Zimmer
        'Mit GastID den Gast als Thema
        '--------------------------------------------------------------------


        Static TelefonLock As Boolean
        If TelefonLock Then Exit Sub
        TelefonLock = True

        ' Without a given guest, the first MRahmen entry with a non-zero GastID decides the guest.
        ' With no such entry, the window opens for all rooms with 0.
        If GastID = 0 Then
            'MierkView ermitteln und Gast einsetzen
            If Me.MRahmen.Count > 0 Then
                For Each iUpr As MarkierungsMerker In Me.MRahmen
                    '1. Gast mit TElefon Starten
                    If iUpr.GastID <> 0 Then
                        GastID = iUpr.GastID
                        Exit For
                    End If
                Next
            End If
            'wird kein Gast gefunden, so kein Start mit Gast
        End If 'GastID = 0 Then


        'Wenn eine GastID Exist, so wird das auch bei Alle zimmer genutzt


        If GastID <> 0 Then
            'Starten mit Gast
            KillMarkierungen()
            ' Only the guest path removes the markings and the toolbox before opening the window;
            ' the all-rooms path leaves them in place.
            KillToolBox()

            Cursor.Current = Cursors.WaitCursor

            Dim thr As FrmTelefonate = New FrmTelefonate()
            thr.StarteTelefonModal(GastID)

        Else
            'Start mit allen Zimmern
            Cursor.Current = Cursors.WaitCursor

            Dim thr As FrmTelefonate = New FrmTelefonate()

            thr.StarteTelefonModal(0)

        End If 'GasiID = 0

        TelefonLock = False

    End Sub

    ''' <summary>
    ''' Prints the chart turned by 90 degrees. Each DrawImage gets upper-left, upper-right and
    ''' lower-left target points, so the image's top edge runs down the page along a fixed x and its
    ''' height runs toward smaller x. The grid lies left of x 700, the date strip between 700 and
    ''' 730 and the event strip between 730 and 760, all from y 250 down; the room header sits
    ''' above, from y 50.
    ''' </summary>
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdoc.PrintPage

        'Jahr drucken
        Dim txt As String = mStartDatum.Year.ToString
        Dim mFont As Font = cfgDatumFont
        Dim mBrush As System.Drawing.Brush
        mBrush = New SolidBrush(cfgDatumFontColor)
        Dim mf As New StringFormat
        mf.FormatFlags = StringFormatFlags.DirectionVertical
        e.Graphics.DrawString(txt, mFont, mBrush, 710, 50, mf)
        mBrush.Dispose()
        mf.Dispose()
        Dim mEnde As Integer
        ' The printed grid grows by 30 per room: 10 rooms give mEnde 350, a strip from 350 to 700.
        ' From 20 rooms on the result is 50 or less, so it is held at 50, the widest strip.
        mEnde = 650 - mAnzZimmerImRaster * 30
        If mEnde < 50 Then
            mEnde = 50
        End If
        Dim defaultImage As Image

        defaultImage = PicZimTag.Image
        Dim destPoints1() As Point = {New Point(700, 250), _
            New Point(700, 1100), _
            New Point(mEnde, 250)}

        e.Graphics.DrawImage(defaultImage, destPoints1)
        defaultImage = picZimmer.Image
        Dim destPoints2() As Point = {New Point(700, 50), _
            New Point(700, 245), _
            New Point(mEnde - 2, 50)}
        e.Graphics.DrawImage(defaultImage, destPoints2)

        defaultImage = PicDatum.Image
        Dim destPoints3() As Point = {New Point(730, 250), _
                                        New Point(730, 1093), _
                                        New Point(700, 250)}
        e.Graphics.DrawImage(defaultImage, destPoints3)

        defaultImage = PicEreignis.Image
        Dim destPoints4() As Point = {New Point(760, 250), _
                                New Point(760, 1093), _
                                New Point(730, 250)}
        e.Graphics.DrawImage(defaultImage, destPoints4)

        e.HasMorePages = False
        Exit Sub

    End Sub

    Private Sub btmPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmPrint.Click

        'Druck starten
        Static DruckLock As Boolean
        ' DruckLock keeps a second click from starting another print while DruckeZimmerspiegel is
        ' still running.
        If DruckLock = False Then
            DruckLock = True

            DruckeZimmerspiegel()
            DruckLock = False
        End If

    End Sub

    Private Sub frmBLP_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged

        Static LocationLock As Boolean
        If LocationLock Then Exit Sub
        LocationLock = True

        'Muss nur Repainted werden, da immer alle Elemente dauerhfook verankert sind.
        If Me.WindowState = FormWindowState.Minimized = False And Me.Visible Then

            'Markierungsrahmen neu zeichnen
            If FunktionStop = False Then
                ' The condition above reads as (WindowState = Minimized) = False, so redrawing
                ' happens only for a visible, non-minimized form. Markings are redrawn only while
                ' FunktionStop is False.
                If MRahmen.Count > 0 Then

                    Dim mDa As MarkierungsMerker
                    For Each mDa In MRahmen
                        ShowMarkierung(mDa)
                    Next
                End If
            End If

            'ToolBox neu Zeichnen
            If ToolboxAktiv > ToolBoxArten.Keine Then
                ' Any value above Keine (-1) is a real toolbox kind, including RubberBoxen with 0.
                ZeigToolbox(ToolboxAktiv)
            End If

        End If
        LocationLock = False

    End Sub

    Private Sub CalendarNavigate1_ValueCanget(ByVal NewDate As Date) Handles CalendarNavigate1.ValueCanget

        Static NavLock As Boolean
        If NavLock Then Exit Sub
        NavLock = True

        'Falls nicht über den Code gesetzt wurde
        If mNeuZeichnenInArbeit = False Then
            ' Navigation runs only when no redraw is in progress and the date lies strictly
            ' between MinDatum and MaxDatum; the two limit dates themselves are ignored.
            If NewDate < MaxDatum And NewDate > MinDatum Then
                Navigationen(Nav.ZumDatum, 0, 0)
            End If
        End If

        NavLock = False

    End Sub

    Private Sub PicZimTag_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicZimTag.MouseLeave

        SetzeInfoPanel(-1, -1)

    End Sub

    ''' <summary>
    ''' SuchLock is reset by hand before each Exit Sub and again at the end, since the handler has
    ''' no Finally block.
    ''' </summary>
    Private Sub btmSuchGast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmSuchGast.Click

        Static SuchLock As Boolean
        If SuchLock Then Exit Sub
        SuchLock = True

        'Gast suchen und dann entweder Gastmarkieren oder das Fenster schließen,
        'alleine wenn das geht ! und Zimmer der Anreise anzeigen
        Dim thr As New FrmGastSuche
        Dim Gast As Integer
        ' StarteGastSuche returns the chosen guest ID; a value of 0 or less skips everything
        ' below.
        Gast = thr.StarteGastSuche(True)
        thr.Close()
        Dim GastGeladen As Boolean = False


        If Gast > 0 Then
            Dim mGast As New ClsGast(Gast)

            ' Only Gastarten.Gast records are located and marked; other kinds fall through without
            ' any action.
            Select Case mGast.GastArt
                Case Gastarten.Gast

                    CalendarNavigate1.Value = mGast.Anreise

                    'Zimmer ermitteln, zimmer Offen? Wartezimmer?
                    'Und kontrollieren nach Anreise UND Abreisedatum

                    Dim nZim As String = mGast.AktuellesZimmer
                    '#3 und 3 sind das gleiche
                    If nZim.IndexOf("#") > -1 Then
                        ' A room written as #3 becomes -3, the negative number GetBPLZimmer gives
                        ' such rooms, which CInt then parses. cfgWartezimmer is switched on and
                        ' all data reloaded before Navigationen looks for the row.
                        nZim = nZim.Replace("#", "-")
                        cfgWartezimmer = True
                        'Aktualisieren
                        Me.SuspendLayout()
                        LadeAlleDaten()
                        ZeichneRasterUndDatum()
                        Me.ResumeLayout()
                    End If
                    Navigationen(Nav.ZumZimmer, 0, CInt(nZim))

                    ' Marking goes ahead only when DQ.GastGefunden is True, the flag GetGast sets
                    ' on a match.
                    FoundGuestRow = DQ.GetGast(Gast)

                    If DQ.GastGefunden Then GastGeladen = True


                    If GastGeladen Then
                        'Markiern
                        'exit on Gastmarkierung False
                        If KeineGastmarkierung Then
                            ' KeineGastmarkierung suppresses marking for one search only: it is
                            ' cleared here and the handler ends.
                            KeineGastmarkierung = False

                            SuchLock = False

                            Exit Sub
                        End If


                        'Rootine ist nur bei Funktionsaktiv
                        If FunktionStop Then
                            SuchLock = False
                            Exit Sub
                        End If

                        'Gast Markieren 
                        If GastInfoFensterAktiv Then GastinfoFensterClose()
                        ' On a successful marking the guest ID is remembered and the guest-marking
                        ' toolbox is shown; an open guest info window is closed first.
                        If CreateGastMarkierung(Gast, 0) Then
                            mAktuellMarkierteGastID = Gast
                            ZeigToolbox(ToolBoxArten.Gastmarkierung)
                        End If
                    End If

            End Select
        End If
        SuchLock = False
    End Sub

    Friend Sub Flash()
        'Blinkt den Panel mit der Lagebschreibung
        BlinkTimer.Interval = 250
        BlinkTimer.Enabled = True


    End Sub

    Private Sub BlinkTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlinkTimer.Tick

        Static BlinkZaehler As Integer
        Static BlinkAn As Boolean

        If BlinkNeuStart Then
            BlinkZaehler = 0
            BlinkAn = False
            BlinkNeuStart = False
        End If

        BlinkZaehler = BlinkZaehler + 1
        If BlinkAn Then
            BlinkAn = False
            lblInfo.Text = ">> " & MelTxt(5) & " <<"
        Else
            BlinkAn = True
            lblInfo.Text = ""
        End If

        ' Trace: tick 1 clears the text, tick 2 shows it, and so on. Tick 8 shows it, stops the
        ' timer and resets the counter, so blinking that reaches tick 8 ends with the message
        ' visible.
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

    ''' <summary>
    ''' Set by BlinkStop, because it is the only way to reset the Static counter and phase in
    ''' BlinkTimer_Tick from outside. After a restart, the next tick counts from zero and hides the
    ''' text first.
    ''' </summary>
    Private BlinkNeuStart As Boolean

    Private Sub BlinkStop()
        BlinkTimer.Enabled = False
        BlinkNeuStart = True
        lblInfo.Text = ""
    End Sub

    Private Sub picZimmer_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picZimmer.SizeChanged

        ' Caps the room column at half the form width, using integer division: a form 1001 wide
        ' allows 500.
        If picZimmer.Width > Me.Width \ 2 Then
            picZimmer.Width = Me.Width \ 2
        End If

    End Sub

    ''' <summary>
    ''' Fills the form with a two-colour gradient from the layout settings. lay.VerlaufToolBack is
    ''' cast straight to LinearGradientMode, so it must hold one of that enum's values. Panel1 takes
    ''' the second colour and is refreshed on every paint.
    ''' </summary>
    Private Sub frmBLP_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint


        Me.ForeColor = lay.ForeColorTool

        Dim DrawRect As Rectangle = _
            New Rectangle(0, 0, Me.Width, Me.Height)


        Dim drawBrush As LinearGradientBrush
        drawBrush = New LinearGradientBrush( _
            DrawRect, lay.BackColor1Tool, lay.BackColor2Tool, _
            CType(lay.VerlaufToolBack, System.Drawing.Drawing2D.LinearGradientMode))

        e.Graphics.FillRectangle(drawBrush, DrawRect)

        drawBrush.Dispose()

        Panel1.BackColor = lay.BackColor2Tool
        Panel1.Refresh()

    End Sub

End Class
