' Hosts a panel on which print zones (cZone controls) are created, selected, moved and resized
' with the mouse or the keyboard, and passes their events on to the owner. Double-clicking a zone
' puts it into move mode: it becomes BewegenObjekt and eight small handles are placed around it.
' Pressing on the zone or on a handle hands the drag to the Windows caption-drag loop, and each
' resulting LocationChanged runs through AllLocationChanged, which resizes the zone and re-places
' the handles. Clicking the empty panel, opening its context menu, right-clicking the zone or
' calling BewegenStop ends move mode and stores the zone's bounds as fractions of the panel; a
' panel resize uses these fractions to rescale zones when Zoom is on. The flags Bewegen and
' AnfasserPlatzieren, together with a static re-entry guard, keep these handlers from interfering
' with each other.
Imports RgDrZone

Public Class cDruckbereich

    ''' <summary>
    ''' Raised with the control a zone passes on its own BewegenBeenden, and with this control
    ''' whenever move mode ends or is about to be replaced by a new one.
    ''' </summary>
    Public Event BewegenBeenden(ByVal sender As Control)
    Public Event BewegenGestartet(ByVal sender As Control)
    ''' <summary>
    ''' Raised with the control whose size the owner should show: a hovered zone, the panel itself,
    ''' or the zone being resized or moved.
    ''' </summary>
    Public Event ControlSize(ByVal ctrl As Control)
    Public Event Zmultiling(ByVal sender As Control)
    ''' <summary>
    ''' Created only in service mode, and attached to the panel on each right mouse press.
    ''' </summary>
    Friend WithEvents waContextMenu As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN with HTCAPTION after ReleaseCapture makes Windows treat the press
    ''' as a press on a title bar, so the control is dragged by the system's own move loop.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Int32 = &HA1
    Private Const HTCAPTION As Int32 = &H2

    Private Declare Function ReleaseCapture Lib "user32.dll" () As Int32
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As Int32, ByVal wMsg As Int32, ByVal wParam As Int32, ByVal lParam As Int32) As Int32
    Private waMenuItem1 As MenuItem
    Private waMenuItem2 As MenuItem
    Private waMenuItem3 As MenuItem
    ''' <summary>
    ''' Panel coordinates of the last press on the empty panel; CreateZonenObjekt places a new zone
    ''' there.
    ''' </summary>
    Private MausX As Int32
    Private MausY As Int32
    Private MausButton As MouseButtons
    ''' <summary>
    ''' True while a zone is in move mode; set in StarteBewegen and cleared in BeendeBewegung.
    ''' </summary>
    Private Bewegen As Boolean = False
    ''' <summary>
    ''' While True, AllLocationChanged ignores every location change, so handles or zones moved in
    ''' code do not feed back into the resize logic.
    ''' </summary>
    Private AnfasserPlatzieren As Boolean = False
    ''' <summary>
    ''' The zone in move mode, or Nothing outside it; KeyDown and the mouse handlers act only on
    ''' this zone.
    ''' </summary>
    Private BewegenObjekt As cZone
    ''' <summary>
    ''' When True, a panel resize rescales every zone from its stored relative bounds.
    ''' </summary>
    Private mZoom As Boolean = False
    Private MausDown As Boolean
    Private RettAnfasserTop As Int32
    Private RettAnfasserLeft As Int32

    ''' <summary>
    ''' The eight handles, created once in Druckbereich_Load; each handle's Tag (1 to 8) selects the
    ''' edge or corner it controls.
    ''' </summary>
    Private AnfasserArray As ArrayList

    Private mRelativHeight As Single
    Private mRelativTop As Single

    Private mBackColor As Color
    Private mBereichsTyp As Int32
    Private mSeite As Int32

    ''' <summary>
    ''' Every zone added through CreateZonenObjekt or AddNewZone, in creation order; exposed through
    ''' DruckZonen and kept in step with the panel's controls by cZoneloeschen.
    ''' </summary>
    Private mDruckZonen As New ArrayList
    Public ZonenTypen As ArrayList

    ''' <summary>
    ''' A handle: a small PictureBox that remembers where it was last placed, so AllLocationChanged
    ''' can tell how far a drag has moved it by comparing with RettLeftPos and RettTopPos.
    ''' </summary>
    Protected Class cAnfasser
        Inherits PictureBox
        Private mRettLeftPos As Int32
        Private mRettTopPos As Int32
        Public Property RettLeftPos() As Int32
            Get
                Return mRettLeftPos
            End Get
            Set(ByVal Value As Int32)
                mRettLeftPos = Value
            End Set
        End Property

        Public Property RettTopPos() As Int32
            Get
                Return mRettTopPos
            End Get
            Set(ByVal Value As Int32)
                mRettTopPos = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Menu texts passed to every new cZone; in service mode entries 0 and 2 become menu captions,
    ''' so the list then needs at least three entries.
    ''' </summary>
    Private ContextMenuTexte As ArrayList

    Private mService As Boolean = False

#Region " Menu für das WorkArea "

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Service turns on the work-area context menu and is passed to each new zone.
    ''' </summary>
    Public Sub New(ByVal myContextMenuTexte As ArrayList, ByVal Service As Boolean)
        MyBase.New()

        mService = Service
        ContextMenuTexte = myContextMenuTexte

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Builds the context menu and eight hidden handles on the panel, all sharing the same
    ''' mouse-down, mouse-up and location handlers and told apart only by their Tag: 1 top left, 2
    ''' top right, 3 bottom right, 4 bottom left, 5 bottom middle, 6 top middle, 7 left middle, 8
    ''' right middle.
    ''' </summary>
    Private Sub Druckbereich_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Erzeuge das ContextMenu für die WorkArea
        ErzeugeContexMenuWorkArea()

        'Erzeuge die Anfasserobjekte für eine Bewegungsobjekt
        AnfasserArray = New ArrayList

        'Links oben
        Dim myAnfasser As New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNWSE
        ' At 5 by 5 pixels, placement offsets each handle by its own size so that it sits just
        ' outside the zone's border.
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 1
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Rechts oben
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNESW
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 2
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Rechts unten
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNWSE
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 3
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Links unten
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNESW
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 4
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Unten
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNS
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 5
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Oben
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNS
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 6
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Links
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeWE
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 7
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

        'Rechts
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeWE
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 8
        myAnfasser.Visible = False
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        pnlWorkArea.Controls.Add(myAnfasser)

    End Sub

    ''' <summary>
    ''' Without service mode the menu stays Nothing, so a right press attaches no menu. Only the
    ''' first item has a click handler; the second is a separator.
    ''' </summary>
    Private Sub ErzeugeContexMenuWorkArea()
        If mService Then
            'Erzeuge das ContextMenu für die WorkArea
            waContextMenu = New ContextMenu
            AddHandler waContextMenu.Popup, AddressOf MyPopupEventHandler
            waMenuItem1 = New MenuItem(ContextMenuTexte(2).ToString)
            waMenuItem2 = New MenuItem("-")
            waMenuItem3 = New MenuItem(ContextMenuTexte(0).ToString)
            With waContextMenu
                .MenuItems.Add(waMenuItem1)
                .MenuItems.Add(waMenuItem2)
                .MenuItems.Add(waMenuItem3)
            End With
            AddHandler waMenuItem1.Click, AddressOf waMenuItemClick
        End If
    End Sub

    ''' <summary>
    ''' Opening the menu ends any active move first, so the handles are hidden before an item can be
    ''' chosen.
    ''' </summary>
    Protected Sub MyPopupEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        If Bewegen Then
            BeendeBewegung()
        End If

    End Sub

    ''' <summary>
    ''' Only the first item creates a zone, at the last press position. The menu is then detached,
    ''' and pnlWorkArea_MouseDown attaches it again on the next right press.
    ''' </summary>
    Private Sub waMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        If mService Then
            If DirectCast(sender, MenuItem) Is waMenuItem1 Then
                'Erzeuge neue Zone mit einem Mausklick an die Position
                CreateZonenObjekt()
            End If
            pnlWorkArea.ContextMenu = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Creates a 100 by 50 zone at the last press and shortens it so it ends at the panel's right
    ''' and bottom edges, but never below 10 by 10. In a 400 by 300 panel, a press at (350, 280)
    ''' gives width 50 and height 20; a press at (395, 295) gives 5 by 5, which is raised to 10 by
    ''' 10, so the zone reaches past the panel edge.
    ''' </summary>
    Private Sub CreateZonenObjekt()
        Dim myZ As New cZone(ContextMenuTexte, mService)
        With myZ
            ' Kept hidden until it is sized, added and has its relative bounds stored, so it
            ' appears only when complete.
            .Visible = False
            .Top = MausY
            .Left = MausX
            .Width = 100
            .Height = 50
            If .Top + .Height > pnlWorkArea.Height Then .Height = pnlWorkArea.Height - .Top
            If MausX + 100 > pnlWorkArea.Width Then .Width = pnlWorkArea.Width - MausX
            If .Height < 10 Then .Height = 10
            If .Width < 10 Then .Width = 10
            .FillColor = Color.White
            .Frame = False
            .FixBreite = False
            .ZonenTyp = 0
            .ZonenTypen = ZonenTypen
            AddHandler .MultiLing, AddressOf ZonenMultiling
            AddHandler .ZoneSize, AddressOf SizeAnzeigen
            AddHandler .DoubleClick, AddressOf ZoneDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .MouseDown, AddressOf CMouseDown
            AddHandler .KillMe, AddressOf cZoneloeschen
            AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
            AddHandler .BewegenStart, AddressOf BewegenStarten
        End With
        ' Added both to the list and to the panel; PlatziereRelativePosition rescales only the
        ' zones it finds among the panel's controls.
        mDruckZonen.Add(myZ)
        pnlWorkArea.Controls.Add(myZ)
        ' Fractions are computed from the panel size at this moment.
        BestimmeRelativePosition(myZ)
        myZ.Visible = True
    End Sub

    ''' <summary>
    ''' Wires events exactly as CreateZonenObjekt does, but leaves the zone hidden, unpositioned and
    ''' without relative bounds; the caller must set these and make the zone visible.
    ''' </summary>
    Public Function AddNewZone() As cZone
        Dim myZ As New cZone(ContextMenuTexte, mService)
        With myZ
            .Visible = False
            .FillColor = Color.White
            .ZonenTypen = ZonenTypen
            AddHandler .MultiLing, AddressOf ZonenMultiling
            AddHandler .ZoneSize, AddressOf SizeAnzeigen
            AddHandler .DoubleClick, AddressOf ZoneDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .MouseDown, AddressOf CMouseDown
            AddHandler .KillMe, AddressOf cZoneloeschen
            AddHandler .BewegenBeenden, AddressOf BewegenAbschalten
            AddHandler .BewegenStart, AddressOf BewegenStarten
        End With
        mDruckZonen.Add(myZ)
        pnlWorkArea.Controls.Add(myZ)
        Return myZ
    End Function

    ''' <summary>
    ''' Passes the zone's own start notification on unchanged, together with the control it reports.
    ''' </summary>
    Private Sub BewegenStarten(ByVal ctl As Control)
        RaiseEvent BewegenGestartet(ctl)
    End Sub

    Private Sub BewegenAbschalten(ByVal ctl As Control)
        RaiseEvent BewegenBeenden(ctl)
    End Sub

    ''' <summary>
    ''' Handles a zone's KillMe request: the zone is removed from the panel and from DruckZonen,
    ''' then disposed.
    ''' </summary>
    Private Sub cZoneloeschen(ByVal Sender As Object)
        Dim btn As cZone
        btn = DirectCast(Sender, cZone)
        pnlWorkArea.Controls.Remove(btn)
        mDruckZonen.Remove(btn)
        btn.Dispose()
    End Sub

    ''' <summary>
    ''' Stores the press position for CreateZonenObjekt. On a right press it attaches the context
    ''' menu, which waMenuItemClick detaches again.
    ''' </summary>
    Private Sub pnlWorkArea_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlWorkArea.MouseDown
        MausX = e.X
        MausY = e.Y
        MausButton = e.Button

        If MausButton = Windows.Forms.MouseButtons.Right Then
            pnlWorkArea.ContextMenu = waContextMenu
        End If
    End Sub

    ''' <summary>
    ''' A double click starts move mode only when no move is active; an active move must first be
    ''' ended, for example by clicking the panel.
    ''' </summary>
    Private Sub ZoneDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Bewegen Then
            Dim btm As cZone
            btm = DirectCast(sender, cZone)
            StarteBewegen(btm)
        End If
    End Sub

    ''' <summary>
    ''' Tells listeners that any earlier move ends, then makes btm the moving zone. The handler is
    ''' removed before it is added, so the zone keeps a single CMouseDown subscription whether or
    ''' not one was already attached; two subscriptions would start the drag twice for each press.
    ''' </summary>
    Private Sub StarteBewegen(ByVal btm As cZone)

        RaiseEvent BewegenBeenden(Me)
        BewegenObjekt = btm
        RemoveHandler BewegenObjekt.MouseDown, AddressOf CMouseDown
        AddHandler BewegenObjekt.MouseDown, AddressOf CMouseDown
        PlatziereDieAnfasserUmDasObjekt()
        btm.Cursor = System.Windows.Forms.Cursors.SizeAll
        Bewegen = True
        RaiseEvent BewegenGestartet(Me)

    End Sub

    ''' <summary>
    ''' Clears the flag first. With a zone in move mode, it stores the zone's final bounds as panel
    ''' fractions, restores its cursor and forgets it. With no zone, it only raises BewegenBeenden
    ''' and hides the handles.
    ''' </summary>
    Private Sub BeendeBewegung()
        Bewegen = False

        RaiseEvent BewegenBeenden(Me)

        If BewegenObjekt IsNot Nothing Then
            RemoveHandler BewegenObjekt.MouseDown, AddressOf CMouseDown
            BestimmeRelativePosition(BewegenObjekt)
            BewegenObjekt.Cursor = System.Windows.Forms.Cursors.Default
            BewegenObjekt = Nothing
        End If

        AnfasserAbschalten()

    End Sub

    ''' <summary>
    ''' Places the handles just outside the moving zone and records each new position in RettLeftPos
    ''' and RettTopPos, which becomes the reference point for the next drag delta.
    ''' AnfasserPlatzieren stays set throughout, so these moves are ignored by AllLocationChanged.
    ''' </summary>
    Private Sub PlatziereDieAnfasserUmDasObjekt()

        AnfasserPlatzieren = True

        With BewegenObjekt
            Dim Tag As Int32

            'Prüfe fix Modus
            If .FixBreite Then
                .Left = 0
                .Width = Me.Width
            Else
                Tag = 0
                For Each myAnfasser As cAnfasser In AnfasserArray
                    Tag = CType(myAnfasser.Tag, Int32)
                    With myAnfasser
                        Select Case Tag
                            Case 1
                                .Top = BewegenObjekt.Top - .Height
                                .Left = BewegenObjekt.Left - .Width
                                .Visible = True
                            Case 2
                                .Top = BewegenObjekt.Top - .Height
                                .Left = BewegenObjekt.Left + BewegenObjekt.Width
                                .Visible = True
                            Case 3
                                .Top = BewegenObjekt.Top + BewegenObjekt.Height
                                .Left = BewegenObjekt.Left + BewegenObjekt.Width
                                .Visible = True
                            Case 4
                                .Top = BewegenObjekt.Top + BewegenObjekt.Height
                                .Left = BewegenObjekt.Left - .Width
                                .Visible = True
                            Case 5
                                .Top = BewegenObjekt.Top + BewegenObjekt.Height
                                ' Centred under the bottom edge. For a zone at Left 50 with Width
                                ' 100, CInt(50 - 2.5) rounds 47.5 to the even 48, which gives Left
                                ' 98.
                                .Left = BewegenObjekt.Left + CInt(BewegenObjekt.Width / 2 - .Width / 2)
                                .Visible = True
                            Case 6
                                .Top = BewegenObjekt.Top - myAnfasser.Height
                                .Left = BewegenObjekt.Left + CInt(BewegenObjekt.Width / 2 - .Width / 2)
                                .Visible = True
                            Case 7
                                ' Centred beside the left edge. A height of 50 gives CInt(22.5) =
                                ' 22 pixels below the zone's top.
                                myAnfasser.Top = BewegenObjekt.Top + CInt(BewegenObjekt.Height / 2 - myAnfasser.Height / 2)
                                myAnfasser.Left = BewegenObjekt.Left - myAnfasser.Width
                                myAnfasser.Visible = True

                            Case 8
                                myAnfasser.Top = BewegenObjekt.Top + CInt(BewegenObjekt.Height / 2 - myAnfasser.Height / 2)
                                myAnfasser.Left = BewegenObjekt.Left + BewegenObjekt.Width
                                myAnfasser.Visible = True
                        End Select

                        ' The saved position is the baseline from which AllLocationChanged
                        ' measures the next handle movement.
                        .RettTopPos = .Top
                        .RettLeftPos = .Left
                    End With
                Next
            End If
        End With

        AnfasserPlatzieren = False

    End Sub

    Private Sub AnfasserAbschalten()
        For Each c As cAnfasser In AnfasserArray
            c.Visible = False
        Next
    End Sub

    ''' <summary>
    ''' Clears MausDown, which AnfasserMouseDown sets when a press on a handle starts a drag.
    ''' </summary>
    Private Sub allMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        MausDown = False
    End Sub

    ''' <summary>
    ''' In move mode, a press on the zone hides the handles, hands the drag to Windows and re-places
    ''' the handles once SendMessage returns, which happens after the system drag loop ends. A right
    ''' press also ends move mode.
    ''' </summary>
    Private Sub CMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If BewegenObjekt IsNot Nothing And Bewegen Then
            AnfasserAbschalten()
            ReleaseCapture()
            SendMessage(BewegenObjekt.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
            PlatziereDieAnfasserUmDasObjekt()

            If e.Button = Windows.Forms.MouseButtons.Right Then
                BeendeBewegung()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A press on a handle starts the same system drag on the handle itself; each LocationChanged
    ''' it causes lets AllLocationChanged resize the zone.
    ''' </summary>
    Private Sub AnfasserMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If BewegenObjekt IsNot Nothing And Bewegen Then
            MausDown = True

            Dim myAnfasser As cAnfasser
            myAnfasser = DirectCast(sender, cAnfasser)

            ReleaseCapture()
            SendMessage(myAnfasser.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If

    End Sub

    Private Sub pnlWorkArea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.Click
        'Beendet den Bewegungs- oder Größenänderungsvorgang
        BeendeBewegung()
    End Sub

    ''' <summary>
    ''' Reacts to location changes of handles and zones. The distance a handle has moved from its
    ''' saved position is applied to the matching zone edges, and then all handles are re-placed,
    ''' which also refreshes their saved positions. A zone moved directly only has its size
    ''' reported, except that a fixed-width zone is pinned back to left 0 and full width.
    ''' </summary>
    Private Sub AllLocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Kept per instance between calls; it drops the nested calls caused by the zone's own
        ' LocationChanged while this method moves it.
        Static LocationChangeAktiv As Boolean

        If AnfasserPlatzieren Then Exit Sub
        If LocationChangeAktiv Then Exit Sub

        LocationChangeAktiv = True
        SuspendLayout()

        If BewegenObjekt IsNot Nothing And Bewegen Then

            Dim mTag As Int32 = 0

            If TypeOf sender Is cAnfasser Then

                Dim myAnfasser As cAnfasser
                myAnfasser = DirectCast(sender, cAnfasser)

                ' For handle 3 saved at (200, 100) and dragged to (210, 95): Width -= 200 - 210
                ' grows the zone by 10, and Height -= 100 - 95 shrinks it by 5. Its top-left
                ' corner stays where it is.
                Select Case CInt(myAnfasser.Tag)
                    ' Top-left handle: the right and bottom edges stay fixed. A zone at (50, 40)
                    ' sized 100 by 50 has this handle at (45, 35). Dragging it to (40, 30) grows
                    ' width and height by 5 and moves the zone to (45, 35), so the right edge
                    ' stays at 150.
                    Case 1
                        BewegenObjekt.Width += myAnfasser.RettLeftPos - myAnfasser.Left
                        BewegenObjekt.Height += myAnfasser.RettTopPos - myAnfasser.Top
                        BewegenObjekt.Top = myAnfasser.Top + myAnfasser.Height
                        BewegenObjekt.Left = myAnfasser.Left + myAnfasser.Width
                    Case 2
                        BewegenObjekt.Width -= myAnfasser.RettLeftPos - myAnfasser.Left
                        BewegenObjekt.Height += myAnfasser.RettTopPos - myAnfasser.Top
                        BewegenObjekt.Top = myAnfasser.Top + myAnfasser.Height

                        ' Once the handle's right side is left of the zone's left edge, the width
                        ' is set to 0 and the zone is moved to the handle.
                        If myAnfasser.Left + myAnfasser.Width < BewegenObjekt.Left Then
                            BewegenObjekt.Width = 0
                            BewegenObjekt.Left = myAnfasser.Left - myAnfasser.Width
                        End If
                    Case 3
                        BewegenObjekt.Width -= myAnfasser.RettLeftPos - myAnfasser.Left
                        BewegenObjekt.Height -= myAnfasser.RettTopPos - myAnfasser.Top

                    Case 4
                        BewegenObjekt.Width += myAnfasser.RettLeftPos - myAnfasser.Left
                        BewegenObjekt.Height -= myAnfasser.RettTopPos - myAnfasser.Top

                        ' Once the handle's bottom is above the zone's top, the height is set to 0
                        ' and the zone is moved to the handle.
                        If myAnfasser.Top + myAnfasser.Height < BewegenObjekt.Top Then
                            BewegenObjekt.Height = 0
                            BewegenObjekt.Top = myAnfasser.Top - myAnfasser.Height
                        End If

                        BewegenObjekt.Left = myAnfasser.Left + myAnfasser.Width

                    Case 5
                        BewegenObjekt.Height -= myAnfasser.RettTopPos - myAnfasser.Top

                    Case 6
                        BewegenObjekt.Height += myAnfasser.RettTopPos - myAnfasser.Top
                        BewegenObjekt.Top = myAnfasser.Top + myAnfasser.Height

                    Case 7
                        BewegenObjekt.Width += myAnfasser.RettLeftPos - myAnfasser.Left
                        BewegenObjekt.Left = myAnfasser.Left + myAnfasser.Width

                    Case 8
                        BewegenObjekt.Width -= myAnfasser.RettLeftPos - myAnfasser.Left
                        If myAnfasser.Left + myAnfasser.Width < BewegenObjekt.Left Then
                            BewegenObjekt.Width = 0
                            BewegenObjekt.Left = myAnfasser.Left - myAnfasser.Width
                        End If

                End Select

                ' A non-zero tag tells the step below to re-place the handles around the resized
                ' zone.
                mTag = CType(myAnfasser.Tag, Int32)

            ElseIf BewegenObjekt.FixBreite Then
                BewegenObjekt.Left = 0
                BewegenObjekt.Width = Me.Width
            Else
                mTag = 0
            End If

            If mTag > 0 Then
                PlatziereDieAnfasserUmDasObjekt()
            End If

            ' Reported for both handle drags and zone moves, so the owner can show the current
            ' size while it changes.
            SizeAnzeigen(BewegenObjekt)

        End If

        ResumeLayout()
        LocationChangeAktiv = False

    End Sub

    Private Sub AllMouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim btn As Control
        btn = DirectCast(sender, Control)

        SizeAnzeigen(btn)
    End Sub

    Private Sub SizeAnzeigen(ByVal ctl As Control)
        RaiseEvent ControlSize(ctl)
    End Sub

    Private Sub ZonenMultiling(ByVal ctl As Control)
        RaiseEvent Zmultiling(ctl)
    End Sub

    ''' <summary>
    ''' Stores the control's bounds as fractions of the panel size; for example, Left 100 in a panel
    ''' 400 pixels wide gives RelativLeft 0.25. Only cZone controls keep these values.
    ''' </summary>
    Private Sub BestimmeRelativePosition(ByVal btm As Control)

        Dim myTop As Single = btm.Top / pnlWorkArea.Height
        Dim myLeft As Single = btm.Left / pnlWorkArea.Width
        Dim myWidth As Single = btm.Width / pnlWorkArea.Width
        Dim myHeight As Single = btm.Height / pnlWorkArea.Height

        If TypeOf btm Is cZone Then
            Dim myZone As cZone
            myZone = DirectCast(btm, cZone)
            With myZone
                .RelativLeft = myLeft
                .RelativTop = myTop
                .RelativHeight = myHeight
                .RelativWidth = myWidth
            End With
        End If

    End Sub

    ''' <summary>
    ''' With Zoom on, each zone in the panel is placed from its stored fractions: RelativLeft 0.25
    ''' in a panel now 800 wide gives Left 200. With Zoom off, zones keep their pixel bounds when
    ''' the panel resizes.
    ''' </summary>
    Private Sub PlatziereRelativePosition()

        If mZoom Then
            For Each myControl As Control In pnlWorkArea.Controls
                If TypeOf myControl Is cZone Then
                    Dim myZone As cZone = DirectCast(myControl, cZone)
                    With myZone
                        .Left = pnlWorkArea.Width * .RelativLeft
                        .Top = pnlWorkArea.Height * .RelativTop
                        .Height = pnlWorkArea.Height * .RelativHeight
                        .Width = pnlWorkArea.Width * .RelativWidth
                    End With
                    myZone = Nothing
                End If
            Next

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Keyboard handling that the owner must call; it acts only while a zone is in move mode. Plain
    ''' arrows move the zone by one pixel. Ctrl+Shift pushes the edge in the arrow's direction out
    ''' by one pixel. Ctrl pulls an edge in: Left shrinks from the right, Right from the left, Down
    ''' from the top, Up from the bottom.
    ''' </summary>
    Public Sub KeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)

        If BewegenObjekt Is Nothing Then Exit Sub
        ' Suppresses AllLocationChanged while the edges change; the handles are re-placed once
        ' afterwards.
        AnfasserPlatzieren = True

        If e.Control And e.Shift Then

            Select Case e.KeyCode
                Case Keys.Right
                    BewegenObjekt.Width += 1
                Case Keys.Left
                    ' The left edge moves out by one while the width grows by one, so the right
                    ' edge stays fixed.
                    BewegenObjekt.Left -= 1
                    BewegenObjekt.Width += 1
                Case Keys.Up
                    BewegenObjekt.Top -= 1
                    BewegenObjekt.Height += 1
                Case Keys.Down
                    BewegenObjekt.Height += 1
            End Select

        ElseIf e.Control Then

            Select Case e.KeyCode
                Case Keys.Left
                    BewegenObjekt.Width -= 1
                Case Keys.Right
                    BewegenObjekt.Left += 1
                    BewegenObjekt.Width -= 1
                Case Keys.Down
                    BewegenObjekt.Top += 1
                    BewegenObjekt.Height -= 1
                Case Keys.Up
                    BewegenObjekt.Height -= 1
            End Select

        Else

            Select Case e.KeyCode
                Case Keys.Left
                    BewegenObjekt.Left -= 1
                Case Keys.Right
                    BewegenObjekt.Left += 1
                Case Keys.Down
                    BewegenObjekt.Top += 1
                Case Keys.Up
                    BewegenObjekt.Top -= 1
            End Select

        End If

        AnfasserPlatzieren = False

        Me.PlatziereDieAnfasserUmDasObjekt()
        Me.SizeAnzeigen(BewegenObjekt)

    End Sub

    ''' <summary>
    ''' Rescaling happens only when Zoom is on.
    ''' </summary>
    Private Sub pnlWorkArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.Resize
        PlatziereRelativePosition()
    End Sub

    Public Property Zoom() As Boolean
        Get
            Return mZoom
        End Get
        Set(ByVal Value As Boolean)
            mZoom = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the list object itself, so changes the caller makes to it also change the zones
    ''' tracked here.
    ''' </summary>
    Public ReadOnly Property DruckZonen() As ArrayList
        Get
            Return mDruckZonen
        End Get

    End Property

    ''' <summary>
    ''' Hovering the empty panel reports this control's own size.
    ''' </summary>
    Private Sub pnlWorkArea_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.MouseHover
        SizeAnzeigen(Me)
    End Sub

    ''' <summary>
    ''' The colour is stored and applied to the work panel, not to this control's own background.
    ''' </summary>
    Public Overrides Property BackColor() As System.Drawing.Color
        Get
            Return mBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mBackColor = Value
            Me.pnlWorkArea.BackColor = mBackColor
        End Set
    End Property

    ''' <summary>
    ''' Stored only; no code in this class reads these values or BereichsTyp and Seite.
    ''' </summary>
    Public Property RelativHeight() As Single
        Get
            Return mRelativHeight
        End Get
        Set(ByVal Value As Single)
            mRelativHeight = Value
        End Set
    End Property

    Public Property RelativTop() As Single
        Get
            Return mRelativTop
        End Get
        Set(ByVal Value As Single)
            mRelativTop = Value
        End Set
    End Property

    Public Property BereichsTyp() As Int32
        Get
            Return mBereichsTyp
        End Get
        Set(ByVal Value As Int32)
            mBereichsTyp = Value
        End Set
    End Property

    Public Property Seite() As Int32
        Get
            Return mSeite
        End Get
        Set(ByVal Value As Int32)
            mSeite = Value
        End Set
    End Property

    ''' <summary>
    ''' Lets the owner end move mode; it does nothing when no move is active.
    ''' </summary>
    Public Sub BewegenStop()

        If Bewegen Then
            BeendeBewegung()
        End If
    End Sub
End Class
