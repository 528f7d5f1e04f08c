' Lays out print documents on two page panels, one for the first page and one for following pages.
' Each panel holds cDruckbereich strips, and each strip contains cZone areas with text, picture
' and line objects. Toolbar commands create, load, save, delete or template a layout: loading
' turns a DruckDocument's stored ratios into pixel controls, and saving walks the controls back
' into a new DruckDocument. SetzeSeitenGroesse turns page millimetres into pixels from screen
' width and zoom, draws the rulers and places the height handles. Dragging a handle resizes
' strips, and BestimmeRelativePosition keeps the ratios current so panel resizes and saves
' reproduce the layout.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports RgDrZone
Imports cDruckbereich
Imports cDruckDocument
''' <summary>
''' Besides the designer controls, the form's state lives in the fields below; most routines read
''' AktiveSeite to choose between pnlSeite1 (tab 0) and pnlSeite2.
''' </summary>
Public Class frmEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Win32 message for a mouse press in a window's non-client area; sent with HTCAPTION it makes
    ''' Windows treat the press as a grab on a title bar and run its own move loop, which is what
    ''' drags a height handle.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Int32 = &HA1
    Private Const HTCAPTION As Int32 = 2


    ''' <summary>
    ''' ReleaseCapture drops the mouse capture the picture box took on MouseDown, so the simulated
    ''' caption press can start the system move loop.
    ''' </summary>
    Private Declare Function ReleaseCapture Lib "user32.dll" () As Integer
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Characters rejected by txtBeschreibung_KeyPress; the description becomes the last field of a
    ''' file name whose fields are separated by '-', so a dash would also break that layout.
    ''' </summary>
    Const VerboteneZeichen As String = "-\/:*?<>|.,"
    ''' <summary>
    ''' Document last loaded by LadeObjekte or LadeTemplate, or built by TemplateSpeichern;
    ''' SpeicherDokument builds its own separate DruckDocument and does not assign it here.
    ''' </summary>
    Private iDokument As DruckDocument
    ''' <summary>
    ''' Description text, kept in step with txtBeschreibung by txtBeschreibung_TextChanged and used
    ''' as the last field of the document file name.
    ''' </summary>
    Private iBeschreibung As String = ""
    Private iDocumentenTyp As drDocumentenTypen
    ''' <summary>
    ''' Screen pixels per millimetre, already multiplied by ZoomFaktor; set only in
    ''' SetzeSeitenGroesse and used to turn every mm value (page, margins, property labels) into
    ''' pixels and back.
    ''' </summary>
    Private PixelJeMM As Single

    Private PageFormat As PapierFormate
    ''' <summary>
    ''' Margins in mm; these defaults apply until the page dialog, a new document or a loaded
    ''' document replaces them.
    ''' </summary>
    Private RandLinks As Integer = 20
    Private RandRechts As Integer = 10
    Private RandOben As Integer = 8
    Private RandUnten As Integer = 10

    ''' <summary>
    ''' Page size in mm and in pixels; the mm pair comes from Form1_Load, the page dialogs or a
    ''' loaded document, while the pixel pair is set only by SetzeSeitenGroesse.
    ''' </summary>
    Private SeitenHmm As Integer
    Private SeitenBmm As Integer
    Private SeitenHPixel As Integer
    Private SeitenBPixel As Integer
    ''' <summary>
    ''' Index of the selected tab: 0 means pnlSeite1, any other value pnlSeite2.
    ''' </summary>
    Private AktiveSeite As Integer = 0
    Private mVariablen As clsStdVariablen = New clsStdVariablen

    ''' <summary>
    ''' Height handle currently being dragged; Nothing outside a drag, so PicLocationChanged ignores
    ''' moves made by code. Cleared whenever the layout is rebuilt or the zoom or tab changes.
    ''' </summary>
    Private mAnfasser As PictureBox
    Private ZoomFaktor As Single

    ''' <summary>
    ''' Last text object reported through ObjectEigenschaftenAnzeige; ListBox1_DoubleClick inserts
    ''' variables into it.
    ''' </summary>
    Private TextEmpfaenger As cTextBox = Nothing

    Private mZonenTypen As clsStdZonen
    ''' <summary>
    ''' Zone-type strings shared by reference with every cDruckbereich and cZone; the list is
    ''' cleared and refilled rather than replaced, so controls holding it see the current content.
    ''' </summary>
    Private ZonenTypenArray As ArrayList
    ''' <summary>
    ''' Texts built once in Form1_Load and handed to every cDruckbereich and cZone this form
    ''' creates.
    ''' </summary>
    Private ContextMenuTexte As ArrayList


    ''' <summary>
    ''' Must be set before the form loads: ToolbarInit reads it to add the template button, and it
    ''' is passed to each cDruckbereich and to the load dialog.
    ''' </summary>
    Private mService As Boolean = False
    ''' <summary>
    ''' True between BewegenStart and BewegenAbschalten; while set, frmEditor_KeyDown routes arrow
    ''' keys to the strips and zones.
    ''' </summary>
    Private mBewegenInAktion As Boolean = False

    Public WriteOnly Property Service() As Boolean
        Set(ByVal Value As Boolean)
            mService = Value
        End Set
    End Property

    ' === frmEditor_Closed ==============================================
    ' Beendet den DokumentenEditor
    ' ===================================================================
    Private Sub frmEditor_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Closing the editor ends the whole application, not just this form.
        Application.Exit()
    End Sub

    ' === Form1_Load ====================================================
    ' Initalisiert den DokumentenEditor
    ' ===================================================================
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Default page by nation: DE, AT, CH and FR get A4 (297 x 210 mm); every other value gets
        ' US Letter (279 x 216 mm).
        Select Case mNation
            Case "DE", "AT", "CH", "FR"
                SeitenHmm = 297
                SeitenBmm = 210
                PageFormat = PapierFormate.A4
            Case Else
                SeitenHmm = 279
                SeitenBmm = 216
                PageFormat = PapierFormate.LetterUS
        End Select

        ' pb1 to pb5 are the drag handles that HoehenKontrolleSetzen assigns to strips; all of
        ' them share the same three handlers and are told apart by sender.
        AddHandler pb1.MouseDown, AddressOf PicMouseDown
        AddHandler pb2.MouseDown, AddressOf PicMouseDown
        AddHandler pb3.MouseDown, AddressOf PicMouseDown
        AddHandler pb4.MouseDown, AddressOf PicMouseDown
        AddHandler pb5.MouseDown, AddressOf PicMouseDown

        AddHandler pb1.MouseUp, AddressOf PicMouseUP
        AddHandler pb2.MouseUp, AddressOf PicMouseUP
        AddHandler pb3.MouseUp, AddressOf PicMouseUP
        AddHandler pb4.MouseUp, AddressOf PicMouseUP
        AddHandler pb5.MouseUp, AddressOf PicMouseUP

        AddHandler pb1.LocationChanged, AddressOf PicLocationChanged
        AddHandler pb2.LocationChanged, AddressOf PicLocationChanged
        AddHandler pb3.LocationChanged, AddressOf PicLocationChanged
        AddHandler pb4.LocationChanged, AddressOf PicLocationChanged
        AddHandler pb5.LocationChanged, AddressOf PicLocationChanged

        ' Index 2 matches the 1.0 factor set next; if the selection changes,
        ' cbZoom_SelectedIndexChanged already runs SetzeSeitenGroesse with the mm size chosen
        ' above.
        cbZoom.SelectedIndex = 2
        ZoomFaktor = 1

        mZonenTypen = New clsStdZonen
        ZonenTypenArray = New ArrayList
        ' The entries are kept in this order; adding new texts at the end leaves the positions of
        ' the existing ones unchanged.
        ContextMenuTexte = New ArrayList
        With ContextMenuTexte
            .Add(Mu.TransText("Abbrechen"))
            .Add(Mu.TransText("Objekt löschen"))
            .Add(Mu.TransText("Neue Zone erstellen"))

            .Add(Mu.TransText("Textformat"))
            .Add(Mu.TransText("Objekt Eigenschaften"))
            .Add(Mu.TransText("Bild laden"))
            .Add(Mu.TransText("Neues Bildobjekt erstellen"))
            .Add(Mu.TransText("Neues Textobjekt erstellen"))
            .Add(Mu.TransText("Bilddateien"))
            .Add(Mu.TransText("Alle Dateien"))
            .Add(Mu.TransText("Neues Linienobjekt erstellen"))
            .Add(Mu.TransText("Zone löschen"))
            .Add(Mu.TransText("Hintergrundbild laden"))
            .Add(Mu.TransText("Bilddatei fehlerhaft oder nicht gefunden"))

            .Add(Mu.TransText("Neues QRObjekt erstellen"))

        End With

        ' ToolbarInit depends on mService being set already; SetzeSeitenGroesse then sizes the
        ' pages and draws the rulers for the default format.
        ToolbarInit()
        SetzeSeitenGroesse()
        Me.Top = 0
        Me.Left = 0
        Mu.TrasWindow(Me)
        ToolBar1.Focus()

    End Sub

    ' === ToolbarInit ===================================================
    ' Macht die Initialisierungen für die Toolbar.
    ' ===================================================================
    Private Sub ToolbarInit()
        ' Rebuilds the button set from scratch; each button's Tag is the key that
        ' ToolBar1_ButtonClick switches on, while Text and ToolTipText are only for display.
        Dim ToolBarButton2 As ToolBarButton
        With ToolBar1
            .Buttons.Clear()
            .Appearance = ToolBarAppearance.Flat
            .BorderStyle = BorderStyle.None
            .ShowToolTips = True
            .ImageList = ilDocuEditor
        End With

        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "neu"
            .Text = "Neu"
            .ToolTipText = "Neues Dokument erstellen."
            .ImageIndex = 3
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "load"
            .Text = "Laden"
            .ToolTipText = "Dokument zum ändern öffnen."
            .ImageIndex = 0
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "save"
            .Text = "Speichern"
            .ToolTipText = "Dokument speichern"
            .ImageIndex = 2
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

        ' Template saving is offered only in service mode.
        If mService Then
            ToolBarButton2 = New ToolBarButton
            With ToolBarButton2
                .Tag = "template"
                .Text = "Als Template speichern"
                .ToolTipText = "Dokument als Template speichern"
                .ImageIndex = 2
            End With
            ToolBar1.Buttons.Add(ToolBarButton2)
        End If

        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "seite"
            .Text = "Seite"
            .ToolTipText = "Seitenformat und Ränder einstellen."
            .ImageIndex = 4
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "close"
            .Text = "Schließen"
            .ToolTipText = "Dokument schließen."
            .ImageIndex = 6
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "delete"
            .Text = "Löschen"
            .ToolTipText = "Dokument löschen"
            .ImageIndex = 5
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

        ' The separator has no Tag and so matches no case in ToolBar1_ButtonClick.
        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Style = ToolBarButtonStyle.Separator
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)


        ToolBarButton2 = New ToolBarButton
        With ToolBarButton2
            .Tag = "ende"
            .Text = "Beenden"
            .ToolTipText = "Dokumenteneditor beenden."
            .ImageIndex = 1
        End With
        ToolBar1.Buttons.Add(ToolBarButton2)

    End Sub

    ' === ToolBar1_ButtonClick ==========================================
    ' Hier wird entschieden was beim drücken des ToolbarButtons 
    '  passieren soll
    ' ===================================================================
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The static flag blocks a second command while one is still running, for example while
        ' one of its dialogs is open; the Finally below always clears it again.
        Static AktiverAuftrag As Boolean
        If AktiverAuftrag Then Exit Sub
        AktiverAuftrag = True
        Try
            Select Case e.Button.Tag.ToString.ToString
                Case "template"
                    TemplateSpeichern()

                Case "delete" 'Das aktuelle Dokument löschen
                    ' Same name pattern as SpeicherDokument: application path, 'PrD00-', numeric
                    ' document type, nation, language and description. For example, type 3, DE, DE
                    ' and 'Standard' give PrD00-3-DE-DE-Standard.DAT. If no such file exists the
                    ' command does nothing.
                    Dim iFull As String = iAppPfad & "PrD00-" & CInt(iDocumentenTyp).ToString & "-" & mNation & "-" & mSprache & "-" & _
                                           iBeschreibung & ".DAT"

                    If IO.File.Exists(iFull) Then
                        Mel.Variablele_1 = iBeschreibung
                        ' A reply of 1 counts as confirmation; only then are the file, the page
                        ' controls, the zone types and the current document discarded.
                        If Mel.Message(MeldungsNummern.Dokument_Löschen) = 1 Then
                            System.IO.File.Delete(iFull)
                            pnlSeite1.Controls.Clear()
                            pnlSeite2.Controls.Clear()
                            ZonenTypenArray.Clear()
                            iBeschreibung = ""
                            iDocumentenTyp = drDocumentenTypen.Keine
                            lblDocutyp.Text = Mu.TransText(iDocumentenTyp.ToString)
                            txtBeschreibung.Text = iBeschreibung

                            iDokument = Nothing
                        End If
                    End If

                Case "save"

                    Dim mSave As New FrmSpeichern
                    ' StartSpeichern returns True on confirmation; the possibly edited description
                    ' is copied back before saving so the file name uses it.
                    If mSave.StartSpeichern(iBeschreibung) Then
                        iBeschreibung = mSave.txtBeschreibung.Text
                        SpeicherDokument()
                    End If
                    mSave.Close()

                Case "ende"
                    Me.Close()

                Case "seite"
                    Dim FrmSeite As New FrmSeite

                    With FrmSeite
                        ' The dialog is preloaded with the current format and margins; on
                        ' confirmation all values, including height and width in mm, are taken
                        ' back.
                        .PapierFormat = PageFormat
                        .RandLinks = RandLinks
                        .RandOben = RandOben
                        .RandRechts = RandRechts
                        .RandUnten = RandUnten

                        If .StartSeiteEinrichten Then
                            PageFormat = .PapierFormat
                            RandLinks = .RandLinks
                            RandOben = .RandOben
                            RandRechts = .RandRechts
                            RandUnten = .RandUnten
                            SeitenHmm = CInt(.nudHoehe.Value)
                            SeitenBmm = CInt(.nudBreite.Value)
                        End If
                        .Close()
                    End With
                    FrmSeite = Nothing

                    ' Runs also when the dialog was cancelled, which just redraws the page with
                    ' unchanged values.
                    SetzeSeitenGroesse()


                Case "load" 'Existierendes Dokument zum ändern laden

                    Dim FrmDocu As New FrmDocuLoad
                    Dim mFile As String
                    ' The nation, language, type and description from the dialog replace the
                    ' current values before mFile is checked, also when mFile comes back empty.
                    mFile = FrmDocu.StarteForm(mService)
                    mNation = FrmDocu.NationKurz
                    mSprache = FrmDocu.SpracheKurz
                    iDocumentenTyp = FrmDocu.DocumentenTyp
                    iBeschreibung = FrmDocu.Beschreibung
                    txtBeschreibung.Text = iBeschreibung
                    FrmDocu.Close()

                    ' An empty string means no file was chosen; an exception from LoadState is
                    ' reported by message, sets GbL_ErrorBehandelt and leaves the page untouched
                    ' because LadeObjekte is not reached.
                    If mFile <> "" Then
                        Try

                            If IO.File.Exists(mFile) Then
                                iDokument = DruckDocument.LoadState(mFile)
                                LadeObjekte()
                            End If
                        Catch ex As Exception
                            GbL_ErrorBehandelt = True
                            Mel.Message(MeldungsNummern.DokumentenLade_Fehlgeschagen)
                        End Try

                    End If

                Case "neu" 'Neues Dokument erstellen
                    ' Drops any handle drag first; on confirmation the new type, format and
                    ' margins are applied, the page is resized, and the stored template for that
                    ' type is laid out.
                    mAnfasser = Nothing

                    Dim fNeuDokument As New FrmDocuNeu
                    If fNeuDokument.StartNeuesDokument Then

                        With fNeuDokument
                            iDocumentenTyp = .DokumentenTyp
                            iBeschreibung = .Beschreibung
                            PageFormat = .PapierFormat
                            RandLinks = .RandLinks
                            RandOben = .RandOben
                            RandRechts = .RandRechts
                            RandUnten = .RandUnten
                            SeitenHmm = CInt(.nudHoehe.Value)
                            SeitenBmm = CInt(.nudBreite.Value)
                        End With

                        lblDocutyp.Text = Mu.TransText(iDocumentenTyp.ToString)
                        txtBeschreibung.Text = iBeschreibung

                        SetzeSeitenGroesse()
                        LadeTemplate()
                    End If
                    fNeuDokument.Close()

                Case "close"
                    ' Clears both pages and resets type and description to their empty state
                    ' without touching any file; unsaved changes are lost once confirmed.
                    If Mel.Message(MeldungsNummern.Dokument_schließen) = 1 Then
                        pnlSeite1.Controls.Clear()
                        pnlSeite2.Controls.Clear()
                        pnlSeite1.Refresh()
                        pnlSeite2.Refresh()
                        ZonenTypenArray.Clear()
                        iBeschreibung = ""
                        iDocumentenTyp = drDocumentenTypen.Keine
                        lblDocutyp.Text = Mu.TransText(iDocumentenTyp.ToString)
                        txtBeschreibung.Text = iBeschreibung
                        iDokument = Nothing
                    End If


            End Select

        Finally
            AktiverAuftrag = False
        End Try

    End Sub


    ' === SetzeSeitenGroesse ============================================
    ' Diese Routine ändert die Form Einstellung
    ' wenn die Seitengröße gewechselt wird.
    ' Z.B. beim öffnen eines Dokumentes.
    ' ===================================================================
    Private Sub SetzeSeitenGroesse()
        ' The static guard keeps nested calls from starting a second layout pass while one is in
        ' progress.
        Static AktiverAuftrag As Boolean
        If AktiverAuftrag Then Exit Sub
        AktiverAuftrag = True
        Me.SuspendLayout()

        Dim randDifferenzWeite As Integer
        Dim randDifferenzHoehe As Integer
        Dim ScreenGroesse As Size
        Dim LinealImage As Image
        Dim gfx As Graphics
        Dim rectF1 As RectangleF
        Dim brush As SolidBrush
        Dim pen As Pen
        Dim pen1 As Pen
        Dim sceibWidthNull As Integer
        Dim sceibWidthEins As Integer
        Dim scZahlNull As Integer
        Dim scZahlEins As Integer

        With TabControl1
            .SuspendLayout()

            ' Frame thickness of the tab control around the page area, measured before resizing so
            ' the tab page's client area can be made exactly page-sized.
            randDifferenzWeite = TabControl1.Width - .SelectedTab.ClientSize.Width
            randDifferenzHoehe = TabControl1.Height - .SelectedTab.ClientSize.Height
        End With

        mAnfasser = Nothing


        ' The scale depends only on the primary screen width. For example, 1280 px is above 1152,
        ' so 1280 / 375 = 3.413 px/mm; 1024 falls in the middle band with 3.057; 800 gives 800 /
        ' 295 = 2.712.
        ScreenGroesse = SystemInformation.PrimaryMonitorSize

        If ScreenGroesse.Width > 1152 Then
            PixelJeMM = ScreenGroesse.Width / 375
        ElseIf ScreenGroesse.Width < 1024 Then
            PixelJeMM = ScreenGroesse.Width / 295
        Else
            PixelJeMM = ScreenGroesse.Width / 335
        End If

        ' With zoom index 3 (factor 1.25), the 1280 px example becomes 4.267 px/mm.
        PixelJeMM = PixelJeMM * ZoomFaktor

        ' A4 at 3.413 px/mm: 297 mm gives CInt(1013.76) = 1014 px high, and 210 mm gives 717 px
        ' wide.
        SeitenHPixel = CInt(SeitenHmm * PixelJeMM)
        SeitenBPixel = CInt(SeitenBmm * PixelJeMM)

        TabControl1.Width = SeitenBPixel + randDifferenzWeite
        TabControl1.Height = SeitenHPixel + randDifferenzHoehe

        ' The page panel sits inside the margins. At 3.413 px/mm, left 20 mm = 68 px and right 10
        ' mm = 34 px, so 717 px leaves 615. Top 8 mm = 27 px and bottom 10 mm = 34 px, so 1014 px
        ' leaves 953. Resizing raises pnlSeite1_Resize, which re-lays the strips from their
        ' ratios.
        With pnlSeite1
            .Top = CInt(RandOben * PixelJeMM)
            .Left = CInt(RandLinks * PixelJeMM)
            .Width = TabControl1.SelectedTab.ClientSize.Width - (CInt(RandLinks * PixelJeMM) + CInt(RandRechts * PixelJeMM))
            .Height = TabControl1.SelectedTab.ClientSize.Height - (CInt(RandOben * PixelJeMM) + CInt(RandUnten * PixelJeMM))
        End With

        ' pnlSeite2 copies the bounds of pnlSeite1, so after each call both pages have the same
        ' pixel size; other routines rely on this when they use pnlSeite1.Width for strips on page
        ' two.
        With pnlSeite2
            .Top = pnlSeite1.Top
            .Left = pnlSeite1.Left
            .Width = pnlSeite1.Width
            .Height = pnlSeite1.Height
        End With

        ' The rulers follow the tab control: the left one spans its height, and the top one sits
        ' just above it and spans its width.
        With pbLinealLeft
            .Top = TabControl1.Top
            .Height = TabControl1.Height
        End With


        With pbLinealTop
            .Top = TabControl1.Top - pbLinealTop.Height
            .Left = TabControl1.Left
            .Width = TabControl1.Width
        End With

        ' The column of height handles stands left of the left ruler with a 1 px gap, starts at
        ' the top margin and is as tall as the page panel.
        With pnlHightCtrl
            .Left = pbLinealLeft.Left - pnlHightCtrl.Width - 1
            .Top = pbLinealLeft.Top + CInt(RandOben * PixelJeMM)
            .Height = pnlSeite1.Height
        End With


        pen = New Pen(Color.Gray)
        pen1 = New Pen(Color.Black)


        ' Short ticks are one third, long ticks two thirds of the ruler's width.
        sceibWidthNull = CInt(pbLinealLeft.Width / 3)
        sceibWidthEins = CInt(pbLinealLeft.Width / 1.5)

        LinealImage = New Bitmap(pbLinealLeft.Width, pbLinealLeft.Height)
        gfx = Graphics.FromImage(LinealImage)

        scZahlNull = 0
        scZahlEins = 0

        ' One tick per 5 mm, which is CInt(3.413 * 5) = 17 px at the example scale. Odd ticks
        ' (1st, 3rd, ...) are long, black and numbered 0, 1, 2 and so on, so a number appears
        ' about every 10 mm. Even ticks are short and grey, and the rounded step makes all marks
        ' approximate.
        For mCnt As Integer = 0 To SeitenHPixel Step CInt(PixelJeMM * 5)

            scZahlNull += 1

            If scZahlNull Mod 2 = 0 Then
                gfx.DrawLine(pen, 0, mCnt, sceibWidthNull, mCnt)
            Else
                gfx.DrawLine(pen1, 0, mCnt, sceibWidthEins, mCnt)

                brush = New SolidBrush(Color.Black)

                ' Font and brush are created and disposed for each label, so none is left open
                ' between iterations.
                Dim tFont As New Font("Microsoft Sans Serif", 7, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

                rectF1 = New RectangleF(1, mCnt, 20, 20)

                gfx.DrawString(scZahlEins.ToString, tFont, brush, rectF1)

                scZahlEins += 1

                tFont.Dispose()
                brush.Dispose()

            End If


        Next
        pbLinealLeft.Image = LinealImage

        ' The top ruler repeats the same tick pattern horizontally across the page width.
        sceibWidthNull = CInt(pbLinealTop.Height / 3)
        sceibWidthEins = CInt(pbLinealTop.Height / 1.5)


        LinealImage = New Bitmap(pbLinealTop.Width, pbLinealTop.Height)
        gfx = Graphics.FromImage(LinealImage)

        scZahlNull = 0
        scZahlEins = 0
        For mCnt As Integer = 0 To SeitenBPixel Step CInt(PixelJeMM * 5)

            scZahlNull += 1

            If scZahlNull Mod 2 = 0 Then
                gfx.DrawLine(pen, mCnt, 0, mCnt, sceibWidthNull)
            Else

                gfx.DrawLine(pen1, mCnt, 0, mCnt, sceibWidthEins)

                brush = New SolidBrush(Color.Black)

                Dim tFont As New Font("Microsoft Sans Serif", 7, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

                rectF1 = New RectangleF(mCnt, 1, 20, 20)

                gfx.DrawString(scZahlEins.ToString, tFont, brush, rectF1)

                scZahlEins += 1

                tFont.Dispose()
                brush.Dispose()

            End If


        Next
        pbLinealTop.Image = LinealImage

        pen1.Dispose()
        pen.Dispose()

        ' Handles are placed only after the panels have their final size.
        HoehenKontrolleSetzen()

        Me.ResumeLayout()
        TabControl1.ResumeLayout()
        AktiverAuftrag = False
    End Sub

    ' === ErzeugeDruckBereiche ==========================================
    ' Erzeugt und initalisiert ein neues Dokument im
    ' Editor.
    ' ===================================================================
    Private Sub ErzeugeDruckBereiche()

        Dim mDruckBereich As cDruckbereich.cDruckbereich

        ' Default layout from the page height: h is one third and h1 one ninth of it. For example,
        ' a 900 px panel gives h = 300 and h1 = 100.
        Dim h As Integer = pnlSeite1.Height \ 3

        Dim h1 As Integer = h \ 3
        Dim Top As Integer = 0


        Me.SuspendLayout()

        ' Offered zone types are those exclusive to the current document type plus those with no
        ' exclusivity. Each entry is a five-digit zero-padded code, a space and the text, so code
        ' 12 gives '00012 ...'. LadeObjekte and LadeTemplateObjekte repeat the same filter.
        ZonenTypenArray.Clear()

        Dim mChar As Char = CChar("0")
        Dim mZone As clsZonenTypeStd
        For Each mZone In mZonenTypen

            If (mZone.DokumentExklusiv = iDocumentenTyp) Or (mZone.DokumentExklusiv = drDocumentenTypen.Keine) Then

                Dim tZonentype As String
                tZonentype = (CInt(mZone.Kennung)).ToString.PadLeft(5, mChar) & " " & mZone.Text
                ZonenTypenArray.Add(tZonentype)

            End If

        Next

        pnlSeite1.SuspendLayout()
        pnlSeite2.SuspendLayout()

        ' Existing strips are discarded. New strips are added top to bottom, because
        ' HoehenKontrolleSetzen pairs them with handles by their index in Controls.
        pnlSeite1.Controls.Clear()
        pnlSeite2.Controls.Clear()

        ' Confirmations and invoices get five strips on page one; with 900 px these are envelope
        ' form 0-300, recipient 300-400, data block 400-500, positions 500-600 and a footer pinned
        ' to 800-900. Page two gets a following-page strip 0-300, a filler 300-400 and a fold line
        ' at 800-900.
        If (iDocumentenTyp = drDocumentenTypen.Bestätigung) Or (iDocumentenTyp = drDocumentenTypen.Rechnung) Then

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = Top
                .Left = 0
                .Width = pnlSeite1.Width
                .Height = h
                .BereichsTyp = cDruckbereich.BereichsTypen.UmschlagFormular
                .BackColor = Color.FromArgb(240, 240, 240)
                .ZonenTypen = ZonenTypenArray
                Top = .Top + .Height

                ' Every strip is wired to the same four handlers, so properties, zone windows and
                ' move mode behave alike on all strips.
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = Top
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width
                .ZonenTypen = ZonenTypenArray
                Top = .Top + .Height
                .BackColor = Color.FromArgb(230, 230, 230)
                .BereichsTyp = cDruckbereich.BereichsTypen.Empfaenger
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = Top
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width
                .BackColor = Color.FromArgb(220, 220, 220)
                .ZonenTypen = ZonenTypenArray
                Top = .Top + .Height

                .BereichsTyp = cDruckbereich.BereichsTypen.DatenBlock

                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = Top
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width
                .BackColor = Color.FromArgb(210, 210, 210)
                .ZonenTypen = ZonenTypenArray
                Top = .Top + .Height

                .BereichsTyp = cDruckbereich.BereichsTypen.Positionen

                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = pnlSeite1.Height - h1
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width
                .BereichsTyp = cDruckbereich.BereichsTypen.Footer

                .BackColor = Color.FromArgb(200, 200, 200)
                .ZonenTypen = ZonenTypenArray

                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            ' Top restarts at 0 for the second page.
            Top = 0
            ' ---------------- Zweite Seite


            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite2.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 2
                .Top = Top
                .Left = 0
                .Width = pnlSeite2.Width
                .Height = h
                Top = .Top + .Height
                .ZonenTypen = ZonenTypenArray
                .BereichsTyp = cDruckbereich.BereichsTypen.Folgeseite

                .BackColor = Color.FromArgb(240, 240, 240)
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite2.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 2
                .Top = Top
                .Height = h1
                .Left = 0
                .Width = pnlSeite2.Width
                Top = .Top + .Height
                .ZonenTypen = ZonenTypenArray
                .BereichsTyp = cDruckbereich.BereichsTypen.Filler

                .BackColor = Color.FromArgb(230, 230, 230)
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite2.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 2
                .Top = pnlSeite2.Height - h1
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width
                .BereichsTyp = cDruckbereich.BereichsTypen.Faltlinie

                .BackColor = Color.FromArgb(200, 200, 200)
                .ZonenTypen = ZonenTypenArray
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

        Else

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = Top
                .Left = 0
                .Width = pnlSeite1.Width
                .Height = h
                .BereichsTyp = BereichsTypen.UmschlagFormular
                .BackColor = Color.FromArgb(240, 240, 240)
                .ZonenTypen = ZonenTypenArray
                Top = .Top + .Height
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = Top
                .Height = h
                .Left = 0
                .Width = pnlSeite1.Width

                .ZonenTypen = ZonenTypenArray
                Top = .Top + .Height
                .BackColor = Color.FromArgb(230, 230, 230)
                .BereichsTyp = cDruckbereich.BereichsTypen.Empfaenger
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite1.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 1
                .Top = pnlSeite1.Height - h1
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width

                .BereichsTyp = cDruckbereich.BereichsTypen.Footer

                .BackColor = Color.FromArgb(200, 200, 200)
                .ZonenTypen = ZonenTypenArray

                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            'Seite 2

            Top = 0

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite2.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 2
                .Top = Top
                .Left = 0
                .Width = pnlSeite2.Width
                .Height = h
                Top = .Top + .Height
                .ZonenTypen = ZonenTypenArray
                .BereichsTyp = cDruckbereich.BereichsTypen.Folgeseite

                .BackColor = Color.FromArgb(240, 240, 240)
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite2.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 2
                .Top = Top
                .Height = h
                .Left = 0
                .Width = pnlSeite2.Width
                Top = .Top + .Height
                .ZonenTypen = ZonenTypenArray
                .BereichsTyp = cDruckbereich.BereichsTypen.Filler

                .BackColor = Color.FromArgb(230, 230, 230)
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

            mDruckBereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            pnlSeite2.Controls.Add(mDruckBereich)
            With mDruckBereich
                .Seite = 2
                .Top = pnlSeite2.Height - h1
                .Height = h1
                .Left = 0
                .Width = pnlSeite1.Width
                .BereichsTyp = cDruckbereich.BereichsTypen.Faltlinie

                .BackColor = Color.FromArgb(200, 200, 200)
                .ZonenTypen = ZonenTypenArray
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart
            End With

        End If

        ' Stores the ratios of the freshly placed strips so later resizes and saves use them, then
        ' attaches the height handles.
        BestimmeRelativePosition()
        HoehenKontrolleSetzen()

        pnlSeite1.ResumeLayout()
        pnlSeite2.ResumeLayout()
        Me.ResumeLayout()

    End Sub

    ' === BewegenStart ==================================================
    ' Schaltet den Hinweistext ein.
    ' ===================================================================
    Private Sub BewegenStart(ByVal ctl As Windows.Forms.Control)
        ' Shows the move hint and turns on arrow-key routing in frmEditor_KeyDown until
        ' BewegenAbschalten clears it.
        mBewegenInAktion = True
        lblBewegenText.Visible = True
    End Sub

    ' === SpeicherDokument ==============================================
    ' Speichert das Dokument dessen Beschreibung in
    ' txtBeschreibung steht.
    ' ===================================================================
    Private Sub SpeicherDokument()

        Dim mFileName As String

        ' An empty or blank description is refused because it forms the last field of the file
        ' name.
        If iBeschreibung.Trim.Length = 0 Then
            Mel.Message(MeldungsNummern.Bitte_geben_Sie_eine_Beschreibung_ein)
            Exit Sub
        End If
        'PrD03-Bestätigung-DE-DE-Standard.DAT
        mFileName = iAppPfad & "PrD00-" & CInt(iDocumentenTyp).ToString & "-" & mNation & "-" & mSprache & "-" & _
                                        iBeschreibung & ".DAT"

        ' Overwriting an existing file needs confirmation (reply 1); any other reply aborts before
        ' anything is built.
        If IO.File.Exists(mFileName) Then

            Mel.Variablele_1 = iBeschreibung
            If Mel.Message(MeldungsNummern.Dokument_überschreiben) <> 1 Then Exit Sub

        End If


        ' Hier wird die Struktur zum Speichern der Zonen usw. aufgebaut.

        Dim mDrDocument As DruckDocument

        Dim mDrBereich As cDruckDocument.DruckBereich
        Dim mDrZone As DruckZone
        Dim mDrObjekt As DruckObject

        ' A fresh DruckDocument is built from the controls on every save; iDokument is not
        ' changed.
        mDrDocument = New cDruckDocument.DruckDocument
        With mDrDocument
            .DokumentenType = CInt(iDocumentenTyp)
            .NationenKuerzel = mNation
            .MarginsBottom = RandUnten
            .MarginsLeft = RandLinks
            .MarginsRight = RandRechts
            .MarginsTop = RandOben

            .PaperSizeHeight = SeitenHmm
            .PaperSizeWidth = SeitenBmm
            .PapierFormat = PageFormat
        End With


        txtBeschreibung.Text = iBeschreibung


        Dim mPan As Control
        Dim mDruckbereich As cDruckbereich.cDruckbereich

        ' Page 1 comes first, then page 2. Within a page, strips are stored in the order of the
        ' panel's Controls collection, and their Seite value tells loading which page they belong
        ' to.
        For mCnt As Integer = 1 To 2

            If mCnt = 1 Then
                mPan = pnlSeite1
            Else
                mPan = pnlSeite2
            End If

            Dim ctl As Control

            For Each ctl In mPan.Controls
                If TypeOf ctl Is cDruckbereich.cDruckbereich Then

                    mDruckbereich = CType(ctl, cDruckbereich.cDruckbereich)

                    Dim mDruckB As cDruckbereich.cDruckbereich = mDruckbereich

                    mDrBereich = mDrDocument.MyDruckbereiche.AddNew
                    With mDruckB

                        mDrBereich.BereichsTyp = .BereichsTyp
                        ' Relative values come from the last BestimmeRelativePosition run, so they
                        ' describe the layout as fractions of the page rather than in pixels.
                        mDrBereich.RelativHeight = .RelativHeight
                        mDrBereich.RelativTop = .RelativTop
                        mDrBereich.Seite = .Seite
                        mDrBereich.BackColor = .BackColor

                    End With

                    ' Sorting by Top reorders the strip's own DruckZonen list in place, so zones
                    ' are saved top to bottom.
                    SortAll(mDruckbereich.DruckZonen)
                    Dim dZone As RgDrZone.cZone
                    For Each dZone In mDruckbereich.DruckZonen

                        mDrZone = mDrBereich.MyDruckZonen.AddNew

                        With dZone
                            mDrZone.BackColor = .FillColor
                            mDrZone.Frame = .Frame
                            mDrZone.RelativHeight = .RelativHeight
                            mDrZone.RelativLeft = .RelativLeft
                            mDrZone.RelativTop = .RelativTop
                            mDrZone.RelativWidth = .RelativWidth
                            mDrZone.FixeBreite = .FixBreite
                            mDrZone.ZonenTyp = .ZonenTyp
                            ' Picture carries the background image name with an optional '{NoPrn}'
                            ' marker; see MachMethaTextZone.
                            mDrZone.Picture = MachMethaTextZone(dZone)
                        End With

                        ' Objects are sorted by Top the same way; controls other than cTextBox,
                        ' cPictureBox and cLinie are skipped when saving.
                        SortAll(dZone.Druckobjekte)
                        For Each dObject As Control In dZone.Druckobjekte
                            If TypeOf dObject Is cTextBox Then
                                Dim DText As cTextBox = CType(dObject, cTextBox)

                                mDrObjekt = mDrZone.MyDruckobjekte.AddNew
                                With DText

                                    mDrObjekt.DruckObjectTyp = DruckObjectTypen.Text
                                    mDrObjekt.FontName = .Font.Name
                                    mDrObjekt.FontSize = .Font.Size
                                    mDrObjekt.FontStyle = CInt(.Font.Style)
                                    mDrObjekt.ForeColor = .ForeColor
                                    ' The font size is saved both in points and as a ratio;
                                    ' loading uses the ratio times the zone height.
                                    mDrObjekt.RelativFontSize = .RelativFontSize
                                    mDrObjekt.RelativHeight = .RelativHeight
                                    mDrObjekt.RelativLeft = .RelativLeft
                                    mDrObjekt.RelativTop = .RelativTop
                                    mDrObjekt.RelativWidth = .RelativWidth
                                    ' The text is stored with its no-print marker folded in; see
                                    ' MachMethaText.
                                    mDrObjekt.Text = MachMethaText(DText)
                                    mDrObjekt.TextAlign = CInt(.TextAlign)
                                    mDrObjekt.ZonenTyp = .ZonenTyp
                                    mDrObjekt.Stretch = .Stretch
                                End With

                            ElseIf TypeOf dObject Is cPictureBox Then

                                Dim DText As cPictureBox = CType(dObject, cPictureBox)

                                mDrObjekt = mDrZone.MyDruckobjekte.AddNew
                                With DText
                                    mDrObjekt.DruckObjectTyp = DruckObjectTypen.Bild
                                    mDrObjekt.Proportion = .Proportion
                                    mDrObjekt.ProportionBehalten = .ProportionBehalten
                                    mDrObjekt.PictureName = .Picture
                                    mDrObjekt.RelativHeight = .RelativHeight
                                    mDrObjekt.RelativLeft = .RelativLeft
                                    mDrObjekt.RelativTop = .RelativTop
                                    mDrObjekt.RelativWidth = .RelativWidth
                                End With

                            ElseIf TypeOf dObject Is cLinie Then

                                Dim DText As cLinie = CType(dObject, cLinie)

                                mDrObjekt = mDrZone.MyDruckobjekte.AddNew
                                With DText
                                    mDrObjekt.DruckObjectTyp = DruckObjectTypen.Linie
                                    mDrObjekt.LinienBreite = .LinienBreite
                                    ' A line's colour is its BackColor, and its thickness is
                                    ' LinienBreite.
                                    mDrObjekt.Linienfarbe = .BackColor

                                    mDrObjekt.RelativHeight = .RelativHeight
                                    mDrObjekt.RelativLeft = .RelativLeft
                                    mDrObjekt.RelativTop = .RelativTop
                                    mDrObjekt.RelativWidth = .RelativWidth

                                End With
                            End If
                        Next

                    Next


                End If
            Next

        Next

        ' Write failures are reported by message and flagged in GbL_ErrorBehandelt instead of
        ' propagating.
        Try
            mDrDocument.SaveState(mFileName)
        Catch ex As Exception

            GbL_ErrorBehandelt = True
            Mel.Message(MeldungsNummern.DokumentenSpeichern_Fehlgeschagen)
        End Try

    End Sub

    ' === SortAll =======================================================
    ' Die ArrayList wird nach Top's sortiert
    ' ===================================================================
    Private Sub SortAll(ByVal Liste As ArrayList)

        ' Bubble sort by Top: each pass swaps neighbours that are out of order, and passes repeat
        ' until one makes no swap. Equal Tops are never swapped, so their order is kept. Lists
        ' with fewer than two entries skip the loop unchanged. Every entry must be a Control.
        Dim mCnt As Integer = 0
        Dim Ctl1 As Windows.Forms.Control = Nothing
        Dim Ctl2 As Windows.Forms.Control = Nothing
        Dim tOK As Boolean = False

        Do
            tOK = False

            For mCnt = 0 To Liste.Count - 2
                Ctl1 = CType(Liste(mCnt), Windows.Forms.Control)
                Ctl2 = CType(Liste(mCnt + 1), Windows.Forms.Control)

                If Ctl1.Top > Ctl2.Top Then
                    ' Remove takes out the first occurrence of Ctl1, which sits at mCnt as long as
                    ' each control appears only once; reinserting it one slot later completes the
                    ' swap.
                    Liste.Remove(Ctl1)
                    Liste.Insert(mCnt + 1, Ctl1)
                    tOK = True
                End If
            Next


        Loop While tOK

    End Sub

    ' === MachMethaTextZone =============================================
    ' Bastelt die Metha-Zusatzinformationen in ein String zusammen
    ' Dieser würd dann gespeichert.
    ' Folgende Informationen sind hier über die Zone enthalten.
    ' - Hintergrundbild
    '
    ' Sofern noch etwas upzufpassen ist oder hinzugefügt wird
    ' muss dies hier und in ZerlegeMethaTextZone eingearbeitet
    ' werden.
    ' ===================================================================
    Private Function MachMethaTextZone(ByVal Zone As RgDrZone.cZone) As String

        ' The result is empty when there is no picture, so a NichtDrucken flag on a zone without a
        ' background image is not stored. For example, 'logo.bmp' with NichtDrucken gives
        ' '{NoPrn}logo.bmp'; ZerlegeMethaTextZone reverses this.
        Dim mString As String = ""

        If Zone.Picture <> "" Then
            If Zone.NichtDrucken Then
                mString = "{NoPrn}" & Zone.Picture
            Else
                mString = Zone.Picture
            End If
        End If

        Return mString

    End Function

    ' === MachMethaText =================================================
    ' Bastelt die Metha-Zusatzinformationen in ein String zusammen
    ' Dieser würd dann gespeichert.
    ' Folgende Informationen sind hier enthalten
    ' - NoPrint ( Wert braucht nur drinzustehen ist beim laden 
    '             egal welche Wert.
    ' Sofern noch etwas upzufpassen ist oder hinzugefügt wird
    ' muss dies hier und in ZerlegeMethaText eingearbeitet
    ' werden.
    ' ===================================================================
    Private Function MachMethaText(ByVal Obj As RgDrZone.cTextBox) As String

        ' Same scheme for text objects: 'Hallo' with NichtDrucken becomes '{NoPrn}Hallo'. Empty
        ' text stays empty, so the flag of an empty object is not kept.
        Dim mString As String = ""
        If Obj.Text <> "" Then
            If Obj.NichtDrucken Then
                mString = "{NoPrn}" & Obj.Text
            Else
                mString = Obj.Text
            End If
        End If

        Return mString

    End Function

    ' === LadeObjekte ===================================================
    ' Lädt die Objekte aus iDokument und stellt sie grafisch dar.
    ' ===================================================================
    Private Sub LadeObjekte()
        ' Without a document there is nothing to show, and the current page stays as it is.
        If iDokument Is Nothing Then Exit Sub

        Me.SuspendLayout()

        pnlSeite1.SuspendLayout()
        pnlSeite2.SuspendLayout()

        pnlSeite1.Controls.Clear()
        pnlSeite2.Controls.Clear()
        mAnfasser = Nothing

        ' The type stored in the file takes precedence over the one reported by the load dialog.
        iDocumentenTyp = CType(iDokument.DokumentenType, drDocumentenTypen)
        lblDocutyp.Text = Mu.TransText(iDocumentenTyp.ToString)
        txtBeschreibung.Text = iBeschreibung

        ' The zone-type list is rebuilt for the loaded type before any strip or zone is created,
        ' since each receives it.
        ZonenTypenArray.Clear()
        Dim drBereich As cDruckDocument.DruckBereich
        Dim drZone As DruckZone
        Dim drObject As DruckObject

        Dim mDruckbereich As cDruckbereich.cDruckbereich
        Dim mZone As RgDrZone.cZone
        Dim mPictureBox As RgDrZone.cPictureBox
        Dim mText As RgDrZone.cTextBox
        Dim mLinie As RgDrZone.cLinie
        Dim mSeiteHeight As Integer

        Dim mChar As Char = CChar("0")
        Dim mZonenTyp As clsZonenTypeStd
        For Each mZonenTyp In mZonenTypen

            If (mZonenTyp.DokumentExklusiv = iDocumentenTyp) Or (mZonenTyp.DokumentExklusiv = drDocumentenTypen.Keine) Then
                Dim tZonentype As String
                tZonentype = (CInt(mZonenTyp.Kennung)).ToString.PadLeft(5, mChar) & " " & mZonenTyp.Text
                ZonenTypenArray.Add(tZonentype)
            End If

        Next


        ' Page format and margins must be taken over, and SetzeSeitenGroesse run, before any
        ' control is created, because every pixel position below is a stored ratio multiplied by
        ' the new panel size.
        With iDokument
            RandLinks = .MarginsLeft
            RandRechts = .MarginsRight
            RandOben = .MarginsTop
            RandUnten = .MarginsBottom
            PageFormat = CType(.PapierFormat, PapierFormate)
            SeitenHmm = .PaperSizeHeight
            SeitenBmm = .PaperSizeWidth
        End With
        SetzeSeitenGroesse()

        ' Each stored strip goes to the page named by its Seite: 1 to pnlSeite1, any other value
        ' to pnlSeite2.
        For Each drBereich In iDokument.MyDruckbereiche

            mDruckbereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            If drBereich.Seite = 1 Then
                pnlSeite1.Controls.Add(mDruckbereich)
                mSeiteHeight = pnlSeite1.Height
            Else
                pnlSeite2.Controls.Add(mDruckbereich)
                mSeiteHeight = pnlSeite2.Height

            End If


            With mDruckbereich
                .RelativTop = drBereich.RelativTop
                .RelativHeight = drBereich.RelativHeight
                .Seite = drBereich.Seite
                ' Ratio to pixels: RelativTop 0.3333 on a 900 px page gives 300 px. Width uses
                ' pnlSeite1 for both pages because the two panels share their size.
                .Top = CInt(mSeiteHeight * drBereich.RelativTop)
                .Height = CInt(mSeiteHeight * drBereich.RelativHeight)
                .Left = 0
                .Width = pnlSeite1.Width

                .BereichsTyp = drBereich.BereichsTyp
                .BackColor = drBereich.BackColor
                .ZonenTypen = ZonenTypenArray
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .Zmultiling, AddressOf ZonenMultiLing
                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart

            End With
            For Each drZone In drBereich.MyDruckZonen
                ' Zones are sized from the strip just sized, and objects below from their zone, so
                ' placement runs strictly parent first.
                mZone = mDruckbereich.AddNewZone

                With mZone
                    .RelativTop = drZone.RelativTop
                    .RelativHeight = drZone.RelativHeight
                    .RelativLeft = drZone.RelativLeft
                    .RelativWidth = drZone.RelativWidth
                    .Top = CInt(mDruckbereich.Height * drZone.RelativTop)
                    .Left = CInt(mDruckbereich.Width * drZone.RelativLeft)
                    .Width = CInt(mDruckbereich.Width * drZone.RelativWidth)
                    .Height = CInt(mDruckbereich.Height * drZone.RelativHeight)
                    ' Removes the '{...}' marker from the stored picture name and sets the zone's
                    ' NichtDrucken flag from it.
                    .Picture = ZerlegeMethaTextZone(drZone.Picture, mZone)
                    .FillColor = drZone.BackColor
                    .Frame = drZone.Frame
                    .ZonenTyp = drZone.ZonenTyp
                    .ZonenTypen = ZonenTypenArray
                    .ContextMenuTexte = ContextMenuTexte
                    .Visible = True
                End With

                For Each drObject In drZone.MyDruckobjekte

                    If drObject.DruckObjectTyp = DruckObjectTypen.Text Then
                        'Label


                        mText = mZone.AddNewText()
                        With mText
                            .RelativTop = drObject.RelativTop
                            .RelativHeight = drObject.RelativHeight
                            .RelativLeft = drObject.RelativLeft
                            .RelativWidth = drObject.RelativWidth
                            .RelativFontSize = drObject.RelativFontSize
                            .Stretch = drObject.Stretch

                            .Top = CInt(mZone.Height * drObject.RelativTop)
                            .Left = CInt(mZone.Width * drObject.RelativLeft)
                            .Width = CInt(mZone.Width * drObject.RelativWidth)
                            .Height = CInt(mZone.Height * drObject.RelativHeight)

                            .Text = ZerlegeMethaText(drObject.Text, mText)
                            .TextAlign = CType(drObject.TextAlign, HorizontalAlignment)
                            .BorderStyle = BorderStyle.FixedSingle
                            .ZonenTyp = drZone.ZonenTyp
                            ' Point size comes from the zone height: a 60 px zone with ratio 0.15
                            ' gives 9, and anything under 5 is raised to 5.
                            Dim tFontSize As Single = mZone.Height * .RelativFontSize
                            If tFontSize < 5 Then tFontSize = 5
                            .Font = New Font(drObject.FontName, tFontSize, CType(drObject.FontStyle, FontStyle), GraphicsUnit.Point, CType(0, Byte))

                            .ForeColor = drObject.ForeColor
                            .Visible = True
                        End With
                    ElseIf drObject.DruckObjectTyp = DruckObjectTypen.Bild Then
                        'Graphik Objekt

                        mPictureBox = mZone.AddNewBild()

                        With mPictureBox
                            .RelativTop = drObject.RelativTop
                            .RelativHeight = drObject.RelativHeight
                            .RelativLeft = drObject.RelativLeft
                            .RelativWidth = drObject.RelativWidth

                            .Top = CInt(mZone.Height * drObject.RelativTop)
                            .Left = CInt(mZone.Width * drObject.RelativLeft)
                            .Width = CInt(mZone.Width * drObject.RelativWidth)
                            .Height = CInt(mZone.Height * drObject.RelativHeight)
                            .Picture = drObject.PictureName
                            .Proportion = drObject.Proportion
                            .ProportionBehalten = drObject.ProportionBehalten
                            .BorderStyle = BorderStyle.FixedSingle
                        End With

                        ' The image is displayed only when a file name is stored; an empty name
                        ' leaves an empty frame.
                        If drObject.PictureName.Trim.Length > 0 Then
                            mZone.BildAnzeigen(mPictureBox)
                        End If

                        mPictureBox.Visible = True

                    ElseIf drObject.DruckObjectTyp = DruckObjectTypen.Linie Then
                        'Linie

                        mLinie = mZone.AddNewLine()

                        ' Lines get back position, width, thickness and colour; their height is
                        ' not set from the stored ratio here.
                        With mLinie
                            .RelativTop = drObject.RelativTop
                            .RelativHeight = drObject.RelativHeight
                            .RelativLeft = drObject.RelativLeft
                            .RelativWidth = drObject.RelativWidth
                            .Top = CInt(mZone.Height * drObject.RelativTop)
                            .Left = CInt(mZone.Width * drObject.RelativLeft)
                            .Width = CInt(mZone.Width * drObject.RelativWidth)
                            .LinienBreite = drObject.LinienBreite
                            .BackColor = drObject.Linienfarbe
                            .Visible = True
                        End With

                    End If
                Next
            Next
        Next

        ' Handles are reattached once all strips exist.
        HoehenKontrolleSetzen()
        Me.ResumeLayout()
        pnlSeite1.ResumeLayout()
        pnlSeite2.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Inverse of MachMethaTextZone. If the text starts with '{', everything up to and including
    ''' the first '}' is a marker block; 'NoPrn' inside it sets NichtDrucken, and the block is
    ''' removed. '{NoPrn}logo.bmp' gives mIndex 7 and returns 'logo.bmp'. Without a '}', mIndex is 0
    ''' and the text comes back unchanged. The flag is only ever set, never cleared.
    ''' </summary>
    Private Function ZerlegeMethaTextZone(ByVal Text As String, ByVal Zone As RgDrZone.cZone) As String
        Dim mString As String = ""

        If Text <> "" Then
            If Text.Substring(0, 1) = "{" Then
                Dim mIndex As Integer = Text.IndexOf("}") + 1
                Dim mSubString As String = Text.Substring(0, mIndex)

                ' Position 0 holds the '{', so any match has an index above 0.
                If mSubString.IndexOf("NoPrn") > 0 Then Zone.NichtDrucken = True

                mString = Text.Remove(0, mIndex)

            Else
                mString = Text

            End If


        End If

        Return mString

    End Function

    ''' <summary>
    ''' Same parsing for text objects and the inverse of MachMethaText: '{NoPrn}Hallo' returns
    ''' 'Hallo' and sets NichtDrucken on TOj.
    ''' </summary>
    Private Function ZerlegeMethaText(ByVal Text As String, ByVal TOj As RgDrZone.cTextBox) As String

        Dim mString As String = ""

        If Text <> "" Then
            If Text.Substring(0, 1) = "{" Then
                Dim mIndex As Integer = Text.IndexOf("}") + 1
                Dim mSubString As String = Text.Substring(0, mIndex)

                If mSubString.IndexOf("NoPrn") > 0 Then TOj.NichtDrucken = True

                mString = Text.Remove(0, mIndex)

            Else
                mString = Text

            End If


        End If


        Return mString

    End Function

    ''' <summary>
    ''' Writes the strip and zone layout of both pages as the template for the current document
    ''' type, e.g. type 3 gives PrD00-3-Template.DAT. Text, picture and line objects are not stored,
    ''' nor are margins or paper size. Zone pictures are written without the no-print marker, and
    ''' the new document replaces iDokument.
    ''' </summary>
    Private Sub TemplateSpeichern()

        Dim DateiName As String
        DateiName = "PrD00-" & CInt(iDocumentenTyp).ToString & "-Template.DAT"

        Dim FileName As String = iAppPfadTemplate & DateiName

        If IO.File.Exists(FileName) Then

            Mel.Variablele_1 = DateiName
            If Mel.Message(MeldungsNummern.Dokument_überschreiben) <> 1 Then Exit Sub

        End If


        ' Hier wird die Struktur zum Speichern der Zonen usw. aufgebaut.

        iDokument = New cDruckDocument.DruckDocument
        With iDokument
            .DokumentenType = CInt(iDocumentenTyp)

        End With


        Dim mDrBereich As cDruckDocument.DruckBereich
        Dim mDrZone As DruckZone

        Dim mPan As Control
        Dim mDruckbereich As cDruckbereich.cDruckbereich

        ' Same page walk as SpeicherDokument but without SortAll, so zones keep their list order.
        For mCnt As Integer = 1 To 2

            If mCnt = 1 Then mPan = pnlSeite1 Else mPan = pnlSeite2


            For Each ctl As Control In mPan.Controls
                If TypeOf ctl Is cDruckbereich.cDruckbereich Then

                    mDruckbereich = CType(ctl, cDruckbereich.cDruckbereich)

                    Dim mDruckB As cDruckbereich.cDruckbereich

                    mDruckB = mDruckbereich

                    mDrBereich = iDokument.MyDruckbereiche.AddNew
                    With mDruckB

                        mDrBereich.BereichsTyp = .BereichsTyp
                        mDrBereich.RelativHeight = .RelativHeight
                        mDrBereich.RelativTop = .RelativTop
                        mDrBereich.Seite = .Seite
                        mDrBereich.BackColor = .BackColor

                    End With

                    For Each dZone As RgDrZone.cZone In mDruckbereich.DruckZonen

                        mDrZone = mDrBereich.MyDruckZonen.AddNew

                        With dZone
                            mDrZone.BackColor = .FillColor
                            mDrZone.Frame = .Frame
                            mDrZone.RelativHeight = .RelativHeight
                            mDrZone.RelativLeft = .RelativLeft
                            mDrZone.RelativTop = .RelativTop
                            mDrZone.RelativWidth = .RelativWidth
                            mDrZone.FixeBreite = .FixBreite
                            mDrZone.ZonenTyp = .ZonenTyp
                            mDrZone.Picture = .Picture
                        End With

                    Next

                End If
            Next

        Next
        ' Failures are reported by message and flagged in GbL_ErrorBehandelt.
        Try
            iDokument.SaveState(FileName)
        Catch ex As Exception

            GbL_ErrorBehandelt = True
            Mel.Message(MeldungsNummern.DokumentenSpeichern_Fehlgeschagen)
        End Try

    End Sub

    ''' <summary>
    ''' Runs after a new document is set up. A stored template for the type is laid out; without
    ''' one, service mode builds the default strips and other users get a message. Errors from
    ''' LoadState or the layout end in a load-failure message.
    ''' </summary>
    Private Sub LadeTemplate()


        Dim DateiName As String = "PrD00-" & CInt(iDocumentenTyp).ToString & "-Template.DAT"

        Dim FileName As String = iAppPfadTemplate & DateiName

        Try

            If IO.File.Exists(FileName) Then
                iDokument = DruckDocument.LoadState(FileName)
                LadeTemplateObjekte()
            Else
                If mService Then
                    ErzeugeDruckBereiche()
                Else
                    Mel.Message(MeldungsNummern.Keine_Template_DatenGefunden)
                End If
            End If
        Catch ex As Exception
            GbL_ErrorBehandelt = True
            Mel.Message(MeldungsNummern.DokumentenLade_Fehlgeschagen)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds strips and zones from iDokument at the page size the caller has already set. Unlike
    ''' LadeObjekte, it keeps the margins and paper size chosen for the new document and creates no
    ''' objects inside the zones.
    ''' </summary>
    Private Sub LadeTemplateObjekte()
        pnlSeite1.Controls.Clear()
        pnlSeite2.Controls.Clear()
        mAnfasser = Nothing
        ZonenTypenArray.Clear()
        Dim drBereich As DruckBereich
        Dim drZone As DruckZone

        Dim mDruckbereich As cDruckbereich.cDruckbereich
        Dim mZone As RgDrZone.cZone
        Dim mSeiteHeight As Integer

        Dim mChar As Char = CChar("0")
        Dim mZonenTyp As clsZonenTypeStd
        For Each mZonenTyp In mZonenTypen

            If (mZonenTyp.DokumentExklusiv = iDocumentenTyp) Or (mZonenTyp.DokumentExklusiv = drDocumentenTypen.Keine) Then

                Dim tZonentype As String
                tZonentype = (CInt(mZonenTyp.Kennung)).ToString.PadLeft(5, mChar) & " " & mZonenTyp.Text
                ZonenTypenArray.Add(tZonentype)
            End If

        Next

        Me.SuspendLayout()

        pnlSeite1.SuspendLayout()
        pnlSeite2.SuspendLayout()

        For Each drBereich In iDokument.MyDruckbereiche

            mDruckbereich = New cDruckbereich.cDruckbereich(ContextMenuTexte, mService)

            If drBereich.Seite = 1 Then
                pnlSeite1.Controls.Add(mDruckbereich)
                mSeiteHeight = pnlSeite1.Height
            Else
                pnlSeite2.Controls.Add(mDruckbereich)
                mSeiteHeight = pnlSeite2.Height

            End If


            With mDruckbereich
                .RelativTop = drBereich.RelativTop
                .RelativHeight = drBereich.RelativHeight
                .Seite = drBereich.Seite
                .Top = CInt(mSeiteHeight * drBereich.RelativTop)
                .Height = CInt(mSeiteHeight * drBereich.RelativHeight)
                .Left = 0
                .Width = pnlSeite1.Width

                .BereichsTyp = drBereich.BereichsTyp
                .BackColor = drBereich.BackColor
                .ZonenTypen = ZonenTypenArray
                AddHandler .ControlSize, AddressOf ObjectEigenschaftenAnzeige
                AddHandler .Zmultiling, AddressOf ZonenMultiLing

                AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
                AddHandler .BewegenGestartet, AddressOf BewegenStart

            End With
            For Each drZone In drBereich.MyDruckZonen
                mZone = mDruckbereich.AddNewZone

                With mZone
                    .RelativTop = drZone.RelativTop
                    .RelativHeight = drZone.RelativHeight
                    .RelativLeft = drZone.RelativLeft
                    .RelativWidth = drZone.RelativWidth
                    .Top = CInt(mDruckbereich.Height * drZone.RelativTop)
                    .Left = CInt(mDruckbereich.Width * drZone.RelativLeft)
                    .Width = CInt(mDruckbereich.Width * drZone.RelativWidth)
                    .Height = CInt(mDruckbereich.Height * drZone.RelativHeight)
                    ' Template pictures are applied as stored, which matches TemplateSpeichern
                    ' writing them without the marker.
                    .Picture = drZone.Picture
                    .FillColor = drZone.BackColor
                    .Frame = drZone.Frame
                    .ZonenTyp = drZone.ZonenTyp
                    .ZonenTypen = ZonenTypenArray
                    .ContextMenuTexte = ContextMenuTexte
                    .Visible = True

                End With

            Next
        Next

        HoehenKontrolleSetzen()
        Me.ResumeLayout()
        pnlSeite1.ResumeLayout()
        pnlSeite2.ResumeLayout()

    End Sub

    ' === PicMouseUP ====================================================
    ' Beim Loslassen der Maus wird mAnfasser auf nothing
    ' gesetzt und damit der Reisemodus beendet.
    ' ===================================================================
    Private Sub PicMouseUP(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Ends a handle drag, so later LocationChanged events of the handles are ignored.
        mAnfasser = Nothing
    End Sub

    ' === PicMouseDown ==================================================
    ' Nur durch Mouse Down aktivieren wir das Schieben
    ' eines Control durch den Anfasser am Control
    ' ===================================================================
    Private Sub PicMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Starting a handle drag first takes every strip and zone out of move mode.
        BewegenAbschaltenAlle()
        mAnfasser = CType(sender, PictureBox)
        ReleaseCapture()
        ' The faked title-bar press lets Windows drag the picture box itself, and each step of
        ' that move raises PicLocationChanged.
        SendMessage(mAnfasser.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)

    End Sub

    ' === PicLocationChanged ============================================
    ' Hier wird Höhe oder Breite des Kontroll geändert.
    '
    ' Nur wenn mAnfasser nicht Nothing ist passiert etwas
    ' mAnfasser ist die Picture welche das Control mit einem Anfasser versieht.
    ' Nur wenn mAnfasser gesetzt ist ( den Anfasser klickt ) passiert in diesem Fall
    ' etwas.
    '
    ' PicMouseUp löscht mAnfasser wieder und beendet somit die Funktion.
    ' ===================================================================
    Private Sub PicLocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Only the handle under drag reacts; moves made by code while no drag is active are
        ' ignored.
        If mAnfasser Is Nothing Then Exit Sub
        If mAnfasser IsNot sender Then Exit Sub
        ' Setting mAnfasser.Top and restacking below move handles again and raise this event; the
        ' static flag makes those nested calls return at once.
        Static AktiverAuftrag As Boolean

        If AktiverAuftrag Then Exit Sub

        Me.SuspendLayout()
        pnlSeite1.SuspendLayout()
        pnlSeite2.SuspendLayout()

        AktiverAuftrag = True

        Dim mPanel As Panel
        If AktiveSeite = 0 Then
            mPanel = pnlSeite1
        Else
            mPanel = pnlSeite2
        End If

        ' A handle's Tag is the strip it belongs to, set in HoehenKontrolleSetzen; a handle
        ' without a strip does nothing.
        If Not (mAnfasser.Tag Is Nothing) Then
            Dim DBereich As cDruckbereich.cDruckbereich = CType(mAnfasser.Tag, cDruckbereich.cDruckbereich)
            ' Handles move only vertically, so any horizontal part of the drag is undone.
            mAnfasser.Left = 0
            ' Bottom-anchored strips (fold line and footer) move their top edge: on a 900 px page
            ' with the handle at 750, the strip becomes top 750 and height 150. A handle dragged
            ' to 0 or less is put back to 1.
            If (DBereich.BereichsTyp = BereichsTypen.Faltlinie) Or (DBereich.BereichsTyp = BereichsTypen.Footer) Then
                If mAnfasser.Top > 0 Then
                    With DBereich
                        .Height = mPanel.Height - mAnfasser.Top
                        .Top = mAnfasser.Top
                    End With

                Else
                    mAnfasser.Top = 1
                End If
            Else

                ' Other strips keep their top and move their bottom edge: strip top 300 with the
                ' handle at 420 gives height 120. The handle cannot go above the strip's top.
                If mAnfasser.Top > DBereich.Top Then
                    With DBereich
                        .Height = Math.Abs(mAnfasser.Top - DBereich.Top)
                    End With
                Else
                    mAnfasser.Top = DBereich.Top
                End If
            End If

            ' Restacking closes the gaps and overlaps the new height causes and refreshes the
            ' ratios.
            AlleBereicheNeuAnordnen()

        End If

        Me.ResumeLayout()
        pnlSeite1.ResumeLayout()
        pnlSeite2.ResumeLayout()

        AktiverAuftrag = False

    End Sub

    ' === AlleBereicheNeuAnordnen =======================================
    ' Beim ändern eines Bereiches. Muss der darunterliegende Bereich
    ' angewasst werden. Deshalb wird diese Routine benötigt damit eineLösch
    ' Luftblasen gleichen werden.
    ' ===================================================================
    Private Sub AlleBereicheNeuAnordnen()

        ' Stacks the active page's strips in Controls order from 1 px, each directly below the
        ' previous one; fold line and footer stay in place. Each handle moves to the edge it
        ' controls. Every control on the panel is cast to cDruckbereich and must carry its handle
        ' in Tag.
        Dim mPan As Panel
        If AktiveSeite = 0 Then
            mPan = pnlSeite1
        Else
            mPan = pnlSeite2
        End If

        Dim dbereich As cDruckbereich.cDruckbereich
        Dim nTop As Integer = 0

        For Each Ctl As Control In mPan.Controls


            dbereich = CType(Ctl, cDruckbereich.cDruckbereich)
            Dim pbx As PictureBox
            pbx = CType(dbereich.Tag, PictureBox)

            If (dbereich.BereichsTyp = BereichsTypen.Faltlinie) Or (dbereich.BereichsTyp = BereichsTypen.Footer) Then
                pbx.Top = Ctl.Top - pbx.Height
            Else
                ' For example, strips 300 and 100 px high get tops 1 and 301.
                dbereich.Top = nTop + 1
                nTop += dbereich.Height
                pbx.Top = Ctl.Top + Ctl.Height - pbx.Height

            End If
        Next

        ' Ratios are refreshed so a later resize or save sees the new layout.
        BestimmeRelativePosition()
    End Sub

    ' === HoehenKontrolleSetzen =========================================
    ' Die Höhenkontrolle am Rand erstellen.
    ' ===================================================================
    Private Sub HoehenKontrolleSetzen()

        ' Gives each strip of the active page one handle from pnlHightCtrl, matched by position:
        ' the first strip gets child 0, the next child 1, and so on. pnlHightCtrl therefore needs
        ' at least as many children as the page has strips, and unused handles stay hidden.
        Dim mIndex As Integer = 0
        Dim mPanel As Panel

        If AktiveSeite = 0 Then
            mPanel = pnlSeite1
        Else
            mPanel = pnlSeite2
        End If

        Dim pct As PictureBox

        For Each pct In pnlHightCtrl.Controls
            pct.Visible = False
        Next

        For Each Ctl As Control In mPanel.Controls
            If TypeOf Ctl Is cDruckbereich.cDruckbereich Then
                Dim dbereich As cDruckbereich.cDruckbereich = CType(Ctl, cDruckbereich.cDruckbereich)
                Dim pbx As PictureBox

                pbx = CType(pnlHightCtrl.Controls(mIndex), PictureBox)
                ' Bottom-anchored strips get the handle just above their top edge; others get it
                ' flush with their bottom. For example, top 300, height 100 and a 5 px handle
                ' place it at 395.
                If (dbereich.BereichsTyp = BereichsTypen.Faltlinie) Or (dbereich.BereichsTyp = BereichsTypen.Footer) Then
                    pbx.Top = dbereich.Top - pbx.Height
                Else
                    pbx.Top = dbereich.Top + dbereich.Height - pbx.Height
                End If

                ' Strip and handle point at each other through Tag; PicLocationChanged and
                ' AlleBereicheNeuAnordnen depend on both links.
                dbereich.Tag = pbx
                pbx.Tag = dbereich
                pbx.Visible = True
                mIndex += 1

            End If
        Next

    End Sub

    ' === SetzeAufRelativePosition ======================================
    ' Nach dem Resize Event muss die Druckbereiche sich
    ' auf die Seite verteilen. Diese Routine passt den
    ' Druckbereich auf den relativ-Top-Wert an.
    ' ===================================================================
    Private Sub SetzeAufRelativePosition(ByVal Seite As Panel)

        ' Runs from the panels' Resize handlers. Heights come from RelativHeight, so 0.3333 on a
        ' 953 px page gives 318. Fold line and footer are pinned to the bottom; the others are
        ' stacked from 0 with a 1 px gap. Widths follow the panel.
        Dim dBereich As cDruckbereich.cDruckbereich
        Dim nTop As Integer = 0

        For Each ctl As Control In Seite.Controls

            If TypeOf ctl Is cDruckbereich.cDruckbereich Then

                dBereich = CType(ctl, cDruckbereich.cDruckbereich)

                With dBereich
                    .Left = 0
                    .Width = Seite.Width
                    .Height = CInt(Seite.Height * .RelativHeight)
                    If (.BereichsTyp = BereichsTypen.Faltlinie) Or (.BereichsTyp = BereichsTypen.Footer) Then
                        .Top = Seite.Height - .Height
                    Else
                        .Top = nTop
                        nTop += .Height + 1
                    End If

                End With

            End If
        Next
        ' Ratios are recomputed from the new pixels, so rounding in this pass carries into them.
        BestimmeRelativePosition()
    End Sub

    ''' <summary>
    ''' Recomputes ratios on both pages. Strip top and height become fractions of the page height
    ''' (300 of 900 gives 0.3333), and zone top and height fractions of their strip's height. Zone
    ''' left and width ratios and object ratios are not changed here.
    ''' </summary>
    Private Sub BestimmeRelativePosition()
        Dim Ctl As Control
        Dim mPanel As Panel
        Dim dzone As cZone
        For mCnt As Integer = 0 To 1

            If mCnt = 0 Then mPanel = pnlSeite1 Else mPanel = pnlSeite2

            For Each Ctl In mPanel.Controls
                If TypeOf Ctl Is cDruckbereich.cDruckbereich Then
                    Dim dbereich As cDruckbereich.cDruckbereich = CType(Ctl, cDruckbereich.cDruckbereich)
                    dbereich.RelativHeight = CSng(dbereich.Height / mPanel.Height)
                    dbereich.RelativTop = CSng(dbereich.Top / mPanel.Height)
                    For Each dzone In dbereich.DruckZonen

                        dzone.RelativHeight = CSng(dzone.Height / dbereich.Height)
                        dzone.RelativTop = CSng(dzone.Top / dbereich.Height)
                    Next

                End If
            Next
        Next
    End Sub

    ' === BewegenAbschalten =============================================
    ' Alle Zonen und Bereich deren Bewegen-Flag ein oder aus
    ' ist werden ausgeschaltet.
    ' ===================================================================
    Private Sub BewegenAbschalten(ByVal ctl As Control)
        ' Handler for a strip's or zone's BewegenBeenden. It clears move mode and the hint, then
        ' stops moving on every other strip and zone of both pages, leaving the sender alone. The
        ' static flag keeps a nested call raised during the loop from starting a second pass.
        Static DurchgangOK As Boolean
        If DurchgangOK Then Exit Sub

        DurchgangOK = True
        mBewegenInAktion = False
        lblBewegenText.Visible = False

        Dim mPanel As Panel
        Dim tCtl As Control
        Dim dBereich As cDruckbereich.cDruckbereich

        For mCnt As Integer = 0 To 1

            If mCnt = 0 Then mPanel = pnlSeite1 Else mPanel = pnlSeite2

            For Each tCtl In mPanel.Controls

                If TypeOf tCtl Is cDruckbereich.cDruckbereich Then
                    dBereich = CType(tCtl, cDruckbereich.cDruckbereich)
                    If Not (tCtl Is ctl) Then dBereich.BewegenStop()

                    For Each dzone As RgDrZone.cZone In dBereich.DruckZonen
                        If Not (dzone Is ctl) Then dzone.BewegenStop()

                    Next
                End If
            Next
        Next
        DurchgangOK = False
    End Sub

    ' === BewegenAbschaltenAlle =========================================
    ' Alle Zonen und Bereich deren Bewegen-Flag ein oder aus
    ' ist werden ausgeschaltet.
    ' ===================================================================
    Private Sub BewegenAbschaltenAlle()
        ' Like BewegenAbschalten but without exception: every strip and zone on both pages is
        ' stopped, while mBewegenInAktion and the hint label stay as they are.
        Static DurchgangOK As Boolean
        If DurchgangOK Then Exit Sub
        DurchgangOK = True

        Dim mPanel As Panel
        Dim Ctl As Control
        Dim dBereich As cDruckbereich.cDruckbereich

        For mCnt As Integer = 0 To 1

            If mCnt = 0 Then mPanel = pnlSeite1 Else mPanel = pnlSeite2

            For Each Ctl In mPanel.Controls

                If TypeOf Ctl Is cDruckbereich.cDruckbereich Then
                    dBereich = CType(Ctl, cDruckbereich.cDruckbereich)
                    dBereich.BewegenStop()

                    For Each dzone As RgDrZone.cZone In dBereich.DruckZonen
                        dzone.BewegenStop()

                    Next
                End If
            Next
        Next
        DurchgangOK = False
    End Sub

    ''' <summary>
    ''' Sets the Zoom flag on the strips and zones of pnlSeite1 only; page-two controls keep their
    ''' flag.
    ''' </summary>
    Private Sub SetzeZoomAlleObjecte(ByVal Zoom As Boolean)

        For Each Ctl As Control In pnlSeite1.Controls

            If TypeOf Ctl Is cDruckbereich.cDruckbereich Then
                Dim dBereich As cDruckbereich.cDruckbereich = CType(Ctl, cDruckbereich.cDruckbereich)
                dBereich.Zoom = Zoom

                For Each dzone As RgDrZone.cZone In dBereich.DruckZonen
                    dzone.Zoom = Zoom
                Next
            End If

        Next

    End Sub


    ''' <summary>
    ''' Handler for a zone's Zmultiling event; passes the zone's four property windows to
    ''' Mu.TrasWindow, as Form1_Load does with this form.
    ''' </summary>
    Private Sub ZonenMultiLing(ByVal ctl As Control)

        Dim mzone As RgDrZone.cZone = CType(ctl, RgDrZone.cZone)

        Mu.TrasWindow(mzone.PropZone)
        Mu.TrasWindow(mzone.PropBild)
        Mu.TrasWindow(mzone.PropText)
        Mu.TrasWindow(mzone.PropLinie)
    End Sub

    ''' <summary>
    ''' Fills the property panel for the control reported by a ControlSize event. It shows a caption
    ''' by type, size in mm, font size for text objects, a position in mm, and red marks where the
    ''' control leaves its parent. For zones and text objects the variable list switches to the zone
    ''' type.
    ''' </summary>
    Private Sub ObjectEigenschaftenAnzeige(ByVal ctl As Control)
        Dim bol As Boolean = False
        Dim mFontSize As Single = 0

        If TypeOf ctl Is cDruckbereich.cDruckbereich Then
            gbx.Text = "Druckbereich"
            bol = True
        ElseIf TypeOf ctl Is RgDrZone.cZone Then
            Dim dZone As RgDrZone.cZone = CType(ctl, RgDrZone.cZone)
            gbx.Text = "Druckzone"

            ZeigVariablenZurZone(CType(dZone.ZonenTyp, drZonenTypen))
        ElseIf TypeOf ctl Is RgDrZone.cTextBox Then
            mFontSize = ctl.Font.Size
            TextEmpfaenger = CType(ctl, RgDrZone.cTextBox)
            gbx.Text = "Textobjekt"
            ZeigVariablenZurZone(CType(TextEmpfaenger.ZonenTyp, drZonenTypen))
        ElseIf TypeOf ctl Is RgDrZone.cPictureBox Then
            gbx.Text = "Bildobjekt"
        ElseIf TypeOf ctl Is RgDrZone.cLinie Then
            gbx.Text = "Linienobjekt"

        End If

        ' Pixels to mm: 341 px at 3.413 px/mm shows 100.
        lblZoBreit.Text = CInt(ctl.Width / PixelJeMM).ToString
        lblZoHoch.Text = CInt(ctl.Height / PixelJeMM).ToString
        If mFontSize <> 0 Then
            lblFontSize.Enabled = True
            lblZoFont.Text = ctl.Font.Size.ToString
        Else
            lblFontSize.Enabled = False
            lblZoFont.Text = ""
        End If

        Dim ControlPos As Point = Me.PointToScreen(New Point(ctl.Left, ctl.Top))
        Dim TabPos As Point = Me.PointToScreen(New Point(TabControl1.SelectedTab.Left, TabControl1.SelectedTab.Top))

        ' Left position in mm from the page edge: the control's left offset against the tab page
        ' plus the left margin, divided by the scale, plus 1. For example, left 34 px, tab page at
        ' 0 and a 20 mm margin at 3.413 px/mm give CInt(1 + 102.27 / 3.413) = 31.
        lblZoLeft.Text = CInt(1 + (ControlPos.X - TabPos.X + RandLinks * PixelJeMM) / PixelJeMM).ToString
        ' A top position is shown only for strips; for other controls the field is cleared.
        If bol Then
            lblZeile.Enabled = True
            lblZoTop.Text = CInt(1 + (ControlPos.Y - TabPos.Y + RandOben * PixelJeMM) / PixelJeMM).ToString
        Else
            lblZoTop.Text = ""
            lblZeile.Enabled = False
        End If

        ' Fields turn red where the control lies partly outside its parent or is larger than it.
        Dim mTab As Control = ctl.Parent
        If ((ctl.Left < 0) Or (ctl.Left + ctl.Width) > mTab.Width) Then
            lblZoLeft.BackColor = Color.Red
        Else
            lblZoLeft.BackColor = System.Drawing.SystemColors.Control
        End If

        If ((ctl.Top < 0) Or (ctl.Top + ctl.Height) > mTab.Height) Then
            lblZoTop.BackColor = Color.Red
        Else
            lblZoTop.BackColor = System.Drawing.SystemColors.Control
        End If

        If ctl.Width > mTab.Width Then
            lblZoBreit.BackColor = Color.Red
        Else
            lblZoBreit.BackColor = System.Drawing.SystemColors.Control
        End If

        If ctl.Height > mTab.Height Then
            lblZoHoch.BackColor = Color.Red
        Else
            lblZoHoch.BackColor = System.Drawing.SystemColors.Control

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the group and variable lists only when the zone type differs from the one shown
    ''' last (static TOld). Because TOld starts at the enum's default value, a first call with that
    ''' value leaves both lists as they are. Only variables for the current document type, or for
    ''' none, are considered.
    ''' </summary>
    Private Sub ZeigVariablenZurZone(ByVal ZonenTyp As drZonenTypen)
        Static AktiverAuftrag As Boolean
        Static TOld As drZonenTypen

        If AktiverAuftrag Then Exit Sub
        AktiverAuftrag = True

        If TOld <> ZonenTyp Then
            TOld = ZonenTyp
            Dim mTOld As String = ""
            Dim ExklusiveGruppe As Boolean = False
            cbbVariablenGruppe.Items.Clear()
            ListBox1.Items.Clear()
            For Each var As clsStdVariable In mVariablen
                If (var.DokumentExklusiv = drDocumentenTypen.Keine) Or (var.DokumentExklusiv = iDocumentenTyp) Then
                    ' Groups of variables not bound to a zone are always offered.
                    If Not var.ZoneExklusiv Then
                        'Variablengruppe füllen

                        If Not cbbVariablenGruppe.Items.Contains(var.Gruppe) Then
                            cbbVariablenGruppe.Items.Add(var.Gruppe)
                        End If

                    End If
                    'Variablen eintragen

                    If var.ZonePrefers = ZonenTyp Then

                        ' Variables preferred by this zone type go into the list. The group of the
                        ' last one found becomes the combo text, and any zone-exclusive one among
                        ' them locks the group choice.
                        ListBox1.Items.Add(var.Kennung & " " & var.Text)
                        If var.ZoneExklusiv Then ExklusiveGruppe = True
                        mTOld = var.Gruppe
                        If Not cbbVariablenGruppe.Items.Contains(var.Gruppe) Then
                            cbbVariablenGruppe.Items.Add(mTOld)
                        End If

                    End If

                End If
            Next

            If mTOld <> "" Then
                cbbVariablenGruppe.Text = mTOld
            End If

            If ExklusiveGruppe Then
                cbbVariablenGruppe.Enabled = False
            Else
                cbbVariablenGruppe.Enabled = True
            End If

        End If

        AktiverAuftrag = False
    End Sub
    ''' <summary>
    ''' A page resize re-lays its strips from their ratios; SetzeSeitenGroesse triggers this
    ''' whenever page size or zoom changes.
    ''' </summary>
    Private Sub pnlSeite1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSeite1.Resize
        SetzeAufRelativePosition(pnlSeite1)
    End Sub

    Private Sub pnlSeite2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlSeite2.Resize
        SetzeAufRelativePosition(pnlSeite2)
    End Sub

    ''' <summary>
    ''' Switching tabs ends all moves and drags and reattaches the handles to the strips of the
    ''' newly visible page.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        BewegenAbschaltenAlle()
        AktiveSeite = TabControl1.SelectedIndex
        mAnfasser = Nothing
        HoehenKontrolleSetzen()
    End Sub

    ' === txtBeschreibung_KeyPress ======================================
    ' Damit die Beschreibung, welche im Dateinamen 
    ' sich wiederspiegelt, keine Zeichen hat, welche 
    ' nicht im Dateinamen vorkommen dürfen.
    ' ===================================================================
    Private Sub txtBeschreibung_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBeschreibung.KeyPress
        ' Marking the key press as handled keeps a listed character from being typed.
        If VerboteneZeichen.IndexOf(e.KeyChar) > -1 Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Keeps iBeschreibung in step with the text box; assignments to txtBeschreibung.Text made in
    ''' code also pass through here.
    ''' </summary>
    Private Sub txtBeschreibung_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBeschreibung.TextChanged
        iBeschreibung = txtBeschreibung.Text
    End Sub


    ''' <summary>
    ''' A click on the toolbar ends any move mode.
    ''' </summary>
    Private Sub ToolBar1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolBar1.MouseDown
        BewegenAbschaltenAlle()
    End Sub

    Private Sub cbZoom_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbZoom.SelectedIndexChanged

        ' Zoom factors by index are 0.5, 0.75, 1, 1.25, 1.5 and 2; any handle drag is dropped
        ' first.
        mAnfasser = Nothing

        Select Case cbZoom.SelectedIndex
            Case 0
                ZoomFaktor = 0.5
            Case 1
                ZoomFaktor = 0.75
            Case 2
                ZoomFaktor = 1
            Case 3
                ZoomFaktor = 1.25
            Case 4
                ZoomFaktor = 1.5
            Case 5
                ZoomFaktor = 2
        End Select

        ' The strips and zones of page one carry the Zoom flag only while SetzeSeitenGroesse
        ' resizes the page.
        SetzeZoomAlleObjecte(True)

        SetzeSeitenGroesse()

        SetzeZoomAlleObjecte(False)
    End Sub

    ''' <summary>
    ''' Lists every variable of the chosen group, without the document-type and zone filters used in
    ''' ZeigVariablenZurZone.
    ''' </summary>
    Private Sub cbbVariablenGruppe_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbbVariablenGruppe.SelectedIndexChanged

        ListBox1.Items.Clear()

        For Each var As clsStdVariable In mVariablen
            If var.Gruppe = cbbVariablenGruppe.Text Then ListBox1.Items.Add(var.Kennung & " " & var.Text)
        Next

    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick

        ' Inserts the first five characters of the chosen entry, in brackets, at the caret of the
        ' last reported text object, provided it can take focus. For example, 'Hallo Welt' with
        ' the caret at 6 and entry '00012 Name' gives 'Hallo [00012]Welt' with the caret at 13.
        If ListBox1.SelectedItems.Count > 0 Then
            If Not (TextEmpfaenger Is Nothing) Then
                If TextEmpfaenger.Focus Then
                    Dim mText, Start, Ende As String
                    Dim mPos As Integer
                    mPos = TextEmpfaenger.SelectionStart


                    Start = TextEmpfaenger.Text.Substring(0, mPos)
                    ' Ende is the rest of the text after the caret, since its length is the total
                    ' length minus mPos.
                    Ende = TextEmpfaenger.Text.Substring(mPos, TextEmpfaenger.Text.Length - Start.Length)


                    mText = "[" & ListBox1.SelectedItem.ToString.Substring(0, 5) & "]"
                    If mPos = 0 Then mText = mText.TrimStart()

                    TextEmpfaenger.Text = Start & mText & Ende

                    TextEmpfaenger.SelectionStart = mPos + mText.Length

                    TextEmpfaenger.Focus()
                End If

            End If
        End If

    End Sub

    ''' <summary>
    ''' While move mode is on, arrow keys go to every strip and zone on both pages, and each decides
    ''' for itself whether to react; Handled stops further processing of the key.
    ''' </summary>
    Private Sub frmEditor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        If mBewegenInAktion Then
            If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then

                Dim mkey As Integer = CInt(e.KeyCode)
                Dim mPan As Panel
                Dim mDruckbereich As cDruckbereich.cDruckbereich
                For mcnt As Integer = 0 To 1

                    If mcnt = 0 Then mPan = pnlSeite1 Else mPan = pnlSeite2


                    For Each ctl As Control In mPan.Controls
                        If TypeOf ctl Is cDruckbereich.cDruckbereich Then

                            mDruckbereich = CType(ctl, cDruckbereich.cDruckbereich)
                            mDruckbereich.KeyDown(e)

                            For Each dZone As RgDrZone.cZone In mDruckbereich.DruckZonen
                                dZone.KeyDown(e)
                            Next
                        End If

                    Next

                Next
                e.Handled = True
            End If
            ' Once set, KeyPreview stays on, so from then on the form sees keys before its child
            ' controls.
            Me.KeyPreview = True
        End If
    End Sub

End Class
