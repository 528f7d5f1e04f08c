' Provides an editable print zone: a user control whose panel pnlWorkArea holds text boxes,
' pictures and lines that the user adds through right-click menus, then moves and resizes with the
' mouse, with eight small handle boxes or with arrow keys passed in from outside. Every object is
' kept both in pnlWorkArea.Controls and in mDruckobjekte. When an object is created or leaves move
' mode, its bounds are stored as fractions of the panel size, and PlatziereRelativePosition turns
' them back into pixels on a panel resize when Zoom is on. A double-click puts one object into
' move mode (Bewegen and BewegenObjekt), and the handles' LocationChanged events drive the resize
' arithmetic until a panel click, a menu popup, a text change or BewegenStop ends it.
' ContextMenuTexte must be filled before Load, because every menu caption and the error text are
' read from it by index.
Option Strict On
Option Explicit On

#Region "cDruckzone"

Public Class cZone
    Inherits System.Windows.Forms.UserControl

#Region "EVENTS"

    ''' <summary>
    ''' Raised at the end of Load, after the property forms, the four context menus and the handles
    ''' exist.
    ''' </summary>
    Public Event MultiLing(ByVal sender As System.Windows.Forms.Control)
    ''' <summary>
    ''' Raised when move mode ends and also at the start of StarteBewegen, before the new object is
    ''' taken over; the sender is the zone.
    ''' </summary>
    Public Event BewegenBeenden(ByVal sender As System.Windows.Forms.Control)
    ''' <summary>
    ''' Raised after move mode is on and the handles have been placed around the selected object.
    ''' </summary>
    Public Event BewegenStart(ByVal sender As System.Windows.Forms.Control)
    ''' <summary>
    ''' Carries the control being moved, resized or hovered, not the zone, so a listener can read
    ''' that control's Left, Top, Width and Height.
    ''' </summary>
    Public Event ZoneSize(ByVal sender As System.Windows.Forms.Control)
    ''' <summary>
    ''' Raised only from the work-area menu entry that exists when the zone was built with Service
    ''' True; the zone does not remove itself.
    ''' </summary>
    Public Event KillMe(ByVal sender As Object)
    ''' <summary>
    ''' Forwards double-clicks, mouse-downs and hovers on pnlWorkArea with the zone as sender; the
    ''' same events on objects inside the panel are not forwarded.
    ''' </summary>
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

#Region "API for Functionality"

    ''' <summary>
    ''' ReleaseCapture followed by a non-client left-button-down with the caption hit code makes
    ''' Windows run its own drag for that window, so the clicked control moves with the mouse;
    ''' CMouseDown uses this for objects and AnfasserMouseDown for handles.
    ''' </summary>
    Private Declare Function ReleaseCapture Lib "user32.dll" () As Integer
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Const WM_NCLBUTTONDOWN As Integer = &HA1
    Const HTCAPTION As Integer = 2

#End Region

#Region "PRIVATE VARIABLES"

    ''' <summary>
    ''' The four menus are built in Load and attached to objects by AllMouseHover and AllEnter;
    ''' waContextMenu sits on pnlWorkArea only between a right mouse-down and the next menu click.
    ''' </summary>
    Friend WithEvents waContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents txContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents pbContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents liContextMenu As System.Windows.Forms.ContextMenu

    ''' <summary>
    ''' The click handlers tell items apart by reference (mi Is ...); separator items get no Click
    ''' handler.
    ''' </summary>
    Private waMenuItem1 As System.Windows.Forms.MenuItem
    Private waMenuItem2 As System.Windows.Forms.MenuItem
    Private waMenuItem3 As System.Windows.Forms.MenuItem
    Private waMenuItem4 As System.Windows.Forms.MenuItem
    Private waMenuItem5 As System.Windows.Forms.MenuItem
    Private waMenuItem6 As System.Windows.Forms.MenuItem
    Private waMenuItem7 As System.Windows.Forms.MenuItem
    Private waMenuItem8 As System.Windows.Forms.MenuItem
    Private waMenuItem9 As System.Windows.Forms.MenuItem
    Private waMenuItem10 As System.Windows.Forms.MenuItem
    Private waMenuItem11 As System.Windows.Forms.MenuItem

    Private txMenuItem1 As System.Windows.Forms.MenuItem
    Private txMenuItem2 As System.Windows.Forms.MenuItem
    Private txMenuItem3 As System.Windows.Forms.MenuItem
    Private txMenuItem4 As System.Windows.Forms.MenuItem
    Private txMenuItem5 As System.Windows.Forms.MenuItem
    Private txMenuItem6 As System.Windows.Forms.MenuItem

    Private pbMenuItem1 As System.Windows.Forms.MenuItem
    Private pbMenuItem2 As System.Windows.Forms.MenuItem
    Private pbMenuItem3 As System.Windows.Forms.MenuItem
    Private pbMenuItem4 As System.Windows.Forms.MenuItem
    Private pbMenuItem5 As System.Windows.Forms.MenuItem
    Private pbMenuItem6 As System.Windows.Forms.MenuItem

    Private liMenuItem1 As System.Windows.Forms.MenuItem
    Private liMenuItem2 As System.Windows.Forms.MenuItem
    Private liMenuItem3 As System.Windows.Forms.MenuItem
    Private liMenuItem4 As System.Windows.Forms.MenuItem
    Private liMenuItem5 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Position of the last mouse-down on pnlWorkArea in panel pixels; the Create methods use it as
    ''' the top-left corner of a new object.
    ''' </summary>
    Private MausX As Integer 'GIBT DIE X-POSITION DER MAUS
    Private MausY As Integer 'GIBT DIE Y-POSITION DER MAUS
    Private MausButton As MouseButtons 'GIBT AN WELCHE MAUSTASTE GEDRÜCKT WURDE
    ''' <summary>
    ''' True while one object is in move mode; double-clicks are ignored while it is set, and
    ''' CMouseDown, AnfasserMouseDown and AllLocationChanged act only when it is set together with
    ''' BewegenObjekt.
    ''' </summary>
    Private Bewegen As Boolean = False 'ALS MERKER DAMIT TEXTE ODER BILDER BEWEGT WERDEN KÖNNEN
    ''' <summary>
    ''' Set while handles or the moved object are repositioned by code, so that the LocationChanged
    ''' events this raises are ignored by AllLocationChanged instead of being read as user drags.
    ''' </summary>
    Private AnfasserPlatzieren As Boolean = False 'WENN ANFASSER PLATZIERT WERDEN IST DER VALUE=TRUE
    ''' <summary>
    ''' The object in move mode, or Nothing; BeendeBewegung clears it.
    ''' </summary>
    Private BewegenObjekt As Control 'ÜBERGIBT DAS BEWEGEN INS PRIVATE CONTROL
    ''' <summary>
    ''' While False, PlatziereRelativePosition leaves every object at its pixel bounds when the
    ''' panel is resized.
    ''' </summary>
    Private mZoom As Boolean = False 'ZOOMFAKTOR EBENFALLS ALS MERKER
    Private MausDown As Boolean 'Maustaste?
    Private RettAnfasserTop As Integer 'Sichern der Position
    Private RettAnfasserLeft As Integer
    ''' <summary>
    ''' Holds the eight handles created in Load; their Tag values 1 to 8 select both where a handle
    ''' is placed and how its drag resizes the object.
    ''' </summary>
    Private AnfasserArray As ArrayList 'Array mit den Anfassern
    ''' <summary>
    ''' The zone's own relative bounds are only stored and returned through the Relativ properties;
    ''' nothing in this class computes them.
    ''' </summary>
    Private mRelativLeft As Single 'RÜCKGABEWERT WENN ZOOMFAKTOR=FALSE
    Private mRelativTop As Single 'RÜCKGABEWERT WENN ZOOMFAKTOR=FALSE
    Private mRelativHeight As Single 'RÜCKGABEWERT WENN ZOOMFAKTOR=FALSE
    Private mRelativWidth As Single 'RÜCKGABEWERT WENN ZOOMFAKTOR=FALSE
    Private mBackColor As Color 'ÜBERGIBT DIE FARBE DER DRUCKZONE
    Private mFrame As Boolean = False 'GIBT AN OB EIN RAHMEN GELEGT WIRD
    ''' <summary>
    ''' Copied to pnlWorkArea.BackColor by the FillColor setter.
    ''' </summary>
    Private mFillColor As Color = Color.White 'Füllfarbe der Druckzone
    Private mFixBreite As Boolean = False 'Breite des Papiers
    Private mNichtDrucken As Boolean = False ' Für defaultDrucker
    Private mZonenTyp As Int32 'ÜBERGIBT DEN ZONENTYP
    Private mPicture As String = "" 'Bildname
    ''' <summary>
    ''' Every text box, picture and line created through this zone; it is exposed by Druckobjekte,
    ''' and the delete menu entries take objects out of it as well as disposing them.
    ''' </summary>
    Private mDruckobjekte As New ArrayList

#Region "FORMULARE"

    'FORMULARE
    Public PropZone As frmZonenPropertys
    ''' <summary>
    ''' Created in Load and closed in cZone_Disposed; the menu handlers open them on the object the
    ''' menu was shown for.
    ''' </summary>
    Public PropText As frmTextPropertys
    Public PropBild As frmBildPropertys
    Public PropLinie As frmLinienPropertys

#End Region

#End Region

#Region "Events"

    ''' <summary>
    ''' mService and ContextMenuTexte are set before InitializeComponent, so both are ready when
    ''' Load builds the menus; mService decides whether the work-area menu gets its extra separator
    ''' and KillMe entry.
    ''' </summary>
    Public Sub New(ByVal myContextMenuTexte As ArrayList, ByVal Service As Boolean)
#Region "Initialisierung"


        mService = Service
        Me.ContextMenuTexte = myContextMenuTexte

        InitializeComponent() 'Initialisieren
#End Region

    End Sub
    ''' <summary>
    ''' This constructor leaves ContextMenuTexte Nothing and mService False, so ContextMenuTexte has
    ''' to be assigned before the control loads, because Load reads menu captions from it.
    ''' </summary>
    Public Sub New()
#Region "Initialisierung"


        InitializeComponent() 'Initialisieren
#End Region

    End Sub
    ''' <summary>
    ''' Builds the forms, the four menus and the eight handles in that order; the menus must exist
    ''' before any object is created, since the Create methods and AddNew functions hand them to
    ''' each new object.
    ''' </summary>
    Private Sub DruckZone_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
#Region "LADE DRUCKLAYOUT STEUERELEMENT"

        'Starten der Formulare
        PropZone = New frmZonenPropertys
        PropText = New frmTextPropertys
        PropBild = New frmBildPropertys
        PropLinie = New frmLinienPropertys

        'Starten der Contextmenüs
        ErzeugeContexMenuWorkArea()
        ErzeugeContexMenuTextBox()
        ErzeugeContexMenuPictureBox()
        ErzeugeContexMenuLinie()

        'Anfasserarray
        AnfasserArray = New ArrayList

        ' Each handle is a hidden 5 by 5 blue box on pnlWorkArea with the same three handlers;
        ' only its cursor and Tag differ, and the Tag alone decides where
        ' PlatziereDieAnfasserUmDasObjekt puts it and which branch of AllLocationChanged resizes
        ' the object.
        Dim myAnfasser As cAnfasser

        'TOP LEFT
        myAnfasser = New cAnfasser
        myAnfasser.Cursor = Cursors.SizeNWSE
        myAnfasser.Width = 5
        myAnfasser.Height = 5
        myAnfasser.BackColor = Color.Blue
        myAnfasser.RettLeftPos = 0
        myAnfasser.RettTopPos = 0
        myAnfasser.Tag = 1
        myAnfasser.Visible = False
        ' A handle's LocationChanged is what drives resizing: when the system drag started in
        ' AnfasserMouseDown moves the handle, AllLocationChanged turns the handle's shift into a
        ' new size of BewegenObjekt.
        AddHandler myAnfasser.MouseDown, AddressOf AnfasserMouseDown
        AddHandler myAnfasser.MouseUp, AddressOf allMouseUp
        AddHandler myAnfasser.LocationChanged, AddressOf AllLocationChanged
        AnfasserArray.Add(myAnfasser)
        ' Handles live on pnlWorkArea beside the objects, so they share its coordinates;
        ' pnlWorkArea_Resize also meets them, but PlatziereRelativePosition leaves them alone.
        pnlWorkArea.Controls.Add(myAnfasser)

        'TOP RIGHT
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

        'BOTTOM LEFT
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

        'BOTTOM RIGHT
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

        'TOP CENTER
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

        'Bottom CENTER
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
        'MID LEFT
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
        'MID RIGHT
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
        RaiseEvent MultiLing(Me)
#End Region
    End Sub
#Region "CONTEXMENU Erzeugen"
    ''' <summary>
    ''' Captions come from ContextMenuTexte indices 4, 5, 1 and 0; the last item (index 0) gets no
    ''' Click handler, so choosing it only closes the menu.
    ''' </summary>
    Private Sub ErzeugeContexMenuPictureBox()
        'ContexMenu selbst erzeugen
        pbContextMenu = New System.Windows.Forms.ContextMenu
        ' All four menus share MyPopupEventHandler, so opening any of them ends move mode first.
        AddHandler pbContextMenu.Popup, AddressOf MyPopupEventHandler

        'MenueItems erzeugen
        pbMenuItem1 = New System.Windows.Forms.MenuItem(ContextMenuTexte(4).ToString)
        pbMenuItem2 = New System.Windows.Forms.MenuItem(ContextMenuTexte(5).ToString)
        pbMenuItem3 = New System.Windows.Forms.MenuItem("-")
        pbMenuItem4 = New System.Windows.Forms.MenuItem(ContextMenuTexte(1).ToString)
        pbMenuItem5 = New System.Windows.Forms.MenuItem("-")
        pbMenuItem6 = New System.Windows.Forms.MenuItem(ContextMenuTexte(0).ToString)
        With pbContextMenu
            'MenueItems einfügen
            .MenuItems.Add(pbMenuItem1)
            .MenuItems.Add(pbMenuItem2)
            .MenuItems.Add(pbMenuItem3)
            .MenuItems.Add(pbMenuItem4)
            .MenuItems.Add(pbMenuItem5)
            .MenuItems.Add(pbMenuItem6)
            'EventAddHandler
            AddHandler Me.pbMenuItem1.Click, AddressOf pbMenuItemClick
            AddHandler Me.pbMenuItem2.Click, AddressOf pbMenuItemClick
            AddHandler Me.pbMenuItem4.Click, AddressOf pbMenuItemClick
        End With
    End Sub
    ''' <summary>
    ''' The line menu wires only properties (index 4) and delete (index 1); the last entry (index 0)
    ''' has no handler.
    ''' </summary>
    Private Sub ErzeugeContexMenuLinie()
        'ContexMenu selbst erzeugen
        liContextMenu = New System.Windows.Forms.ContextMenu
        AddHandler liContextMenu.Popup, AddressOf MyPopupEventHandler

        'MenueItems erzeugen
        liMenuItem1 = New System.Windows.Forms.MenuItem(ContextMenuTexte(4).ToString)
        liMenuItem2 = New System.Windows.Forms.MenuItem("-")
        liMenuItem3 = New System.Windows.Forms.MenuItem(ContextMenuTexte(1).ToString)
        liMenuItem4 = New System.Windows.Forms.MenuItem("-")
        liMenuItem5 = New System.Windows.Forms.MenuItem(ContextMenuTexte(0).ToString)
        With liContextMenu
            'MenueItems einfügen
            .MenuItems.Add(liMenuItem1)
            .MenuItems.Add(liMenuItem2)
            .MenuItems.Add(liMenuItem3)
            .MenuItems.Add(liMenuItem4)
            .MenuItems.Add(liMenuItem5)
            'EventAddHandler
            AddHandler Me.liMenuItem1.Click, AddressOf liMenuItemClick
            AddHandler Me.liMenuItem3.Click, AddressOf liMenuItemClick

        End With
    End Sub

    ''' <summary>
    ''' The text menu wires properties (index 4), font (index 3) and delete (index 1); the last
    ''' entry (index 0) has no handler.
    ''' </summary>
    Private Sub ErzeugeContexMenuTextBox()
        'ContexMenu selbst erzeugen
        txContextMenu = New System.Windows.Forms.ContextMenu
        AddHandler txContextMenu.Popup, AddressOf MyPopupEventHandler

        'MenueItems erzeugen
        txMenuItem1 = New System.Windows.Forms.MenuItem(ContextMenuTexte(4).ToString)
        txMenuItem2 = New System.Windows.Forms.MenuItem(ContextMenuTexte(3).ToString)
        txMenuItem3 = New System.Windows.Forms.MenuItem("-")
        txMenuItem4 = New System.Windows.Forms.MenuItem(ContextMenuTexte(1).ToString)
        txMenuItem5 = New System.Windows.Forms.MenuItem("-")
        txMenuItem6 = New System.Windows.Forms.MenuItem(ContextMenuTexte(0).ToString)
        With txContextMenu
            'MenueItems einfügen
            .MenuItems.Add(txMenuItem1)
            .MenuItems.Add(txMenuItem2)
            .MenuItems.Add(txMenuItem3)
            .MenuItems.Add(txMenuItem4)
            .MenuItems.Add(txMenuItem5)
            .MenuItems.Add(txMenuItem6)
            'EventAddHandler
            AddHandler Me.txMenuItem1.Click, AddressOf txMenuItemClick
            AddHandler Me.txMenuItem2.Click, AddressOf txMenuItemClick
            AddHandler Me.txMenuItem4.Click, AddressOf txMenuItemClick
        End With
    End Sub

    ''' <summary>
    ''' Reads ContextMenuTexte up to index 14, so the list needs at least 15 entries; index 11 is
    ''' read only when mService is True.
    ''' </summary>
    Private Sub ErzeugeContexMenuWorkArea()
        'ContexMenu selbst erzeugen
        waContextMenu = New System.Windows.Forms.ContextMenu
        AddHandler waContextMenu.Popup, AddressOf MyPopupEventHandler

        'MenueItems erzeugen
        waMenuItem1 = New System.Windows.Forms.MenuItem(ContextMenuTexte(4).ToString)
        waMenuItem2 = New System.Windows.Forms.MenuItem(ContextMenuTexte(12).ToString)
        waMenuItem3 = New System.Windows.Forms.MenuItem("-")
        waMenuItem4 = New System.Windows.Forms.MenuItem(ContextMenuTexte(7).ToString)
        waMenuItem5 = New System.Windows.Forms.MenuItem(ContextMenuTexte(6).ToString)
        waMenuItem6 = New System.Windows.Forms.MenuItem(ContextMenuTexte(10).ToString)
        ' Without mService, waMenuItem7 and waMenuItem8 stay Nothing, so they are neither added
        ' nor wired, and the KillMe branch in waMenuItemClick cannot match any clicked item.
        If mService Then
            waMenuItem7 = New System.Windows.Forms.MenuItem("-")
            waMenuItem8 = New System.Windows.Forms.MenuItem(ContextMenuTexte(11).ToString)
        End If
        waMenuItem9 = New System.Windows.Forms.MenuItem("-")
        waMenuItem10 = New System.Windows.Forms.MenuItem(ContextMenuTexte(0).ToString)
        waMenuItem11 = New System.Windows.Forms.MenuItem(ContextMenuTexte(14).ToString)
        With waContextMenu
            'MenueItems einfügen
            .MenuItems.Add(waMenuItem1)
            .MenuItems.Add(waMenuItem2)
            .MenuItems.Add(waMenuItem3)
            .MenuItems.Add(waMenuItem4)
            .MenuItems.Add(waMenuItem5)
            ' Item 11 is added out of numeric order, so its entry appears after the picture entry
            ' and before the line entry.
            .MenuItems.Add(waMenuItem11)
            .MenuItems.Add(waMenuItem6)
            If mService Then
                .MenuItems.Add(waMenuItem7)
                .MenuItems.Add(waMenuItem8)
            End If

            .MenuItems.Add(waMenuItem9)
            .MenuItems.Add(waMenuItem10)
        End With
        'EventAddHandler
        AddHandler Me.waMenuItem1.Click, AddressOf waMenuItemClick
        AddHandler Me.waMenuItem2.Click, AddressOf waMenuItemClick
        AddHandler Me.waMenuItem4.Click, AddressOf waMenuItemClick
        AddHandler Me.waMenuItem5.Click, AddressOf waMenuItemClick
        AddHandler Me.waMenuItem6.Click, AddressOf waMenuItemClick
        AddHandler Me.waMenuItem11.Click, AddressOf waMenuItemClick
        If mService Then
            AddHandler Me.waMenuItem8.Click, AddressOf waMenuItemClick

        End If

    End Sub

    ''' <summary>
    ''' Ending the mode stores the object's relative bounds and hides the handles before the menu is
    ''' shown.
    ''' </summary>
    Protected Sub MyPopupEventHandler(ByVal sender As Object, ByVal e As EventArgs)
        'DER HANDLER SORGT DAFÜR DASS BEI ÖFFNEN EINES KONTEXTMENUES DER MODUS DER BEWEGUNG BEENDET WIRD

        If Bewegen Then BeendeBewegung()
    End Sub

#End Region

#Region "CONTEXMENUITEM Click"
    ''' <summary>
    ''' SourceControl is the control the menu was opened on; AllMouseHover and AllEnter attach
    ''' liContextMenu only to cLinie objects, which keeps the cast valid.
    ''' </summary>
    Private Sub liMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        'LINIE

        Dim mi As MenuItem
        Dim liText As cLinie
        mi = CType(sender, MenuItem)

        liText = CType(liContextMenu.SourceControl, cLinie)

        If mi Is liMenuItem1 Then
            'Eigenschaften
            PropLinie.StarteForm(liText)
        ElseIf mi Is liMenuItem3 Then
            'Löschen
            Me.Controls.Remove(liText)
            ' Taking the line out of mDruckobjekte as well keeps Druckobjekte in step with the
            ' objects on the panel.
            mDruckobjekte.Remove(liText)
            liText.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Properties (item 1) redisplays the image only when PropBild.StarteForm returns True, so a
    ''' dialog that returns False leaves the picture as it was.
    ''' </summary>
    Private Sub pbMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        'Bild

        Dim mi As MenuItem
        Dim myPic As cPictureBox
        mi = CType(sender, MenuItem)

        myPic = CType(pbContextMenu.SourceControl, cPictureBox)

        If mi Is pbMenuItem2 Then
            'Bild auswählen
            Me.Bildauswahl(myPic)
        ElseIf mi Is pbMenuItem4 Then
            'Bild löschen
            Me.Controls.Remove(myPic)
            mDruckobjekte.Remove(myPic)
            myPic.Dispose()
        ElseIf mi Is pbMenuItem1 Then
            If PropBild.StarteForm(myPic) Then
                BildAnzeigen(myPic)
            End If
        End If
    End Sub

    ''' <summary>
    ''' After a font change the size is stored as a fraction of the panel height, e.g. 12 pt on a
    ''' 600 pixel panel gives 0.02, which PlatziereRelativePosition multiplies back on resize.
    ''' </summary>
    Private Sub txMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        'Textbox

        Dim mi As MenuItem
        Dim myText As cTextBox
        mi = CType(sender, MenuItem)

        myText = CType(txContextMenu.SourceControl, cTextBox)
        If mi Is txMenuItem2 Then
            'Schriftart ändern
            Me.Schriftauswahl(myText)
            myText.RelativFontSize = myText.Font.Size / pnlWorkArea.Height
            myText.Focus()
        ElseIf mi Is txMenuItem4 Then
            'Feld löschen
            Me.Controls.Remove(myText)
            mDruckobjekte.Remove(myText)
            myText.Dispose()
        ElseIf mi Is txMenuItem1 Then

            If PropText.StarteForm(myText) Then
                myText.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Each create branch works at the last right mouse-down point stored in MausX and MausY;
    ''' afterwards the menu is detached from pnlWorkArea in every case.
    ''' </summary>
    Private Sub waMenuItemClick(ByVal sender As Object, ByVal e As EventArgs)
        'ContextMenu der Druckzone
        Dim mi As MenuItem = CType(sender, MenuItem)

        If mi Is waMenuItem1 Then
            'Eigenschaften starten
            PropZone.StarteForm(Me, ZonenTypen, mService)
            'alle Texte der Zone auf den Zonentyp einstellen
            Dim dr As Object
            For Each dr In mDruckobjekte
                If TypeOf dr Is cTextBox Then CType(dr, cTextBox).ZonenTyp = Me.ZonenTyp
            Next
        ElseIf mi Is waMenuItem2 Then
            'Bild auswählen
            Bildauswahl()
        ElseIf mi Is waMenuItem4 Then
            'Textfeld erstellen
            Me.CreateTextObjekt()
        ElseIf mi Is waMenuItem5 Then
            'Bild erstellen
            Me.CreateBildObjekt()
        ElseIf mi Is waMenuItem6 Then
            'Linie erstellen
            Me.CreateLinienObjekt()
        ElseIf mi Is waMenuItem8 Then
            ' The owner decides what happens to the zone; nothing here disposes it.
            RaiseEvent KillMe(Me)
        ElseIf mi Is waMenuItem11 Then
            'QR-Objekt erstellen
            Me.CreateQRObjekt()
        End If

        'Contextmenu entfernen
        pnlWorkArea.ContextMenu = Nothing
    End Sub
#End Region

#Region "Neues Steuerement Erzeugen"

    ''' <summary>
    ''' A new line starts 50 pixels wide at the mouse point; if fewer than 100 pixels remain to the
    ''' right edge, it takes the remaining space instead, e.g. panel width 400 and MausX 380 give
    ''' 20. Its height is not set here.
    ''' </summary>
    Private Sub CreateLinienObjekt()
        'Neues Linienobjekt z.B. Trennlinie
        Dim MeineLinie As cLinie
        MeineLinie = New cLinie
        ' Objects are added hidden; BestimmeRelativePosition at the end shows and focuses them
        ' once their bounds are final.
        MeineLinie.Visible = False
        pnlWorkArea.Controls.Add(MeineLinie)
        mDruckobjekte.Add(MeineLinie)
        With MeineLinie
            .Top = MausY
            .Left = MausX
            .Width = 50
            If MausX + 100 > pnlWorkArea.Width Then .Width = pnlWorkArea.Width - MausX
            .LinienBreite = 1
            .BackColor = Color.Black
            .ContextMenu = liContextMenu
            ' AddNewLine wires the same four handlers, so lines added from outside behave like
            ' lines created here.
            AddHandler .DoubleClick, AddressOf LinieDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter
        End With
        Me.BestimmeRelativePosition(MeineLinie)
    End Sub

    ''' <summary>
    ''' A new picture is a 50 by 50 box clipped to the panel and then held at a 10 pixel minimum:
    ''' with panel height 300 and MausY 295 the height first becomes 5 and then 10, so the box
    ''' reaches past the bottom edge.
    ''' </summary>
    Private Sub CreateBildObjekt()
        'Bild Erstellen
        Dim MeinBild As cPictureBox
        MeinBild = New cPictureBox
        MeinBild.Visible = False
        pnlWorkArea.Controls.Add(MeinBild)
        mDruckobjekte.Add(MeinBild)
        With MeinBild
            .Top = MausY
            .Left = MausX
            .Width = 50
            .Height = 50
            If .Top + .Height > pnlWorkArea.Height Then .Height = pnlWorkArea.Height - .Top
            If MausX + 100 > pnlWorkArea.Width Then .Width = pnlWorkArea.Width - MausX
            If .Height < 10 Then .Height = 10
            If .Width < 10 Then .Width = 10
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = pbContextMenu
            AddHandler .DoubleClick, AddressOf BildDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter
        End With
        Me.BestimmeRelativePosition(MeinBild)
    End Sub
    ''' <summary>
    ''' Builds the same box as CreateBildObjekt, but preloads a fixed bitmap from the program folder
    ''' and turns ProportionBehalten off, so the box can be stretched freely.
    ''' </summary>
    Private Sub CreateQRObjekt()
        'Bild Erstellen
        Dim MeinBild As cPictureBox
        MeinBild = New cPictureBox
        MeinBild.Visible = False
        pnlWorkArea.Controls.Add(MeinBild)
        mDruckobjekte.Add(MeinBild)
        With MeinBild
            .Top = MausY
            .Left = MausX
            .Width = 50
            .Height = 50
            If .Top + .Height > pnlWorkArea.Height Then .Height = pnlWorkArea.Height - .Top
            If MausX + 100 > pnlWorkArea.Width Then .Width = pnlWorkArea.Width - MausX
            If .Height < 10 Then .Height = 10
            If .Width < 10 Then .Width = 10
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = pbContextMenu
            'Bild zuweisen
            .Picture = "##QR-A4##.bmp"
            Dim strBildname As String = Application.StartupPath
            If Not strBildname.EndsWith("\") Then strBildname = strBildname & "\"

            strBildname = strBildname & "##QR-A4##.bmp"
            ' A missing or unreadable file is ignored: the box stays empty and white, while
            ' Picture still names the file.
            Try
                Dim newBild As System.Drawing.Image = Image.FromFile(strBildname.Replace("\"c, IO.Path.DirectorySeparatorChar))
                .ProportionBehalten = False
                .Image = newBild
            Catch ex As Exception

            End Try

            AddHandler .DoubleClick, AddressOf BildDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter
        End With
        Me.BestimmeRelativePosition(MeinBild)
    End Sub

    ''' <summary>
    ''' Text boxes take 100 pixels width with the same right-edge clipping as the other objects; the
    ''' height ends at 18 because it is assigned after the clipping checks.
    ''' </summary>
    Private Sub CreateTextObjekt()
        'Textfeld erstellen
        Dim MeinText As New cTextBox(Me.txContextMenu)
        MeinText.Visible = False
        mDruckobjekte.Add(MeinText)
        pnlWorkArea.Controls.Add(MeinText)

        With MeinText
            .BackColor = Color.Beige
            .BorderStyle = BorderStyle.FixedSingle
            .Top = MausY
            .Left = MausX
            .Width = 100
            If .Top + .Height > pnlWorkArea.Height Then .Height = pnlWorkArea.Height - .Top
            If MausX + 100 > pnlWorkArea.Width Then .Width = pnlWorkArea.Width - MausX
            If .Height < 10 Then .Height = 18
            If .Width < 10 Then .Width = 10
            .Height = 18
            .Multiline = True
            .WordWrap = True
            .AutoSize = True
            .AcceptsReturn = True
            .AcceptsTab = True
            .TextAlign = System.Windows.Forms.HorizontalAlignment.Left
            ' New text boxes take the zone's current ZonenTyp; later changes reach them only
            ' through the zone properties menu entry.
            .ZonenTyp = Me.mZonenTyp

            AddHandler .DoubleClick, AddressOf TextDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter
        End With

        ' Storing the relative bounds also makes the box visible; Focus then puts the caret in it.
        Me.BestimmeRelativePosition(MeinText)
        MeinText.Focus()

    End Sub

#End Region

#Region "DoubleClick"
    ''' <summary>
    ''' Every mouse-down records position and button; only the right button attaches waContextMenu,
    ''' which then appears for that right click.
    ''' </summary>
    Private Sub pnlWorkArea_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlWorkArea.MouseDown
        'MAUSPOSITION UND TASTE ERMITTELN
        MausX = e.X
        MausY = e.Y
        MausButton = e.Button
        'UMSCHALTEN AUF CONTEXTMENU ERFOLGT RECHTS
        If MausButton = MouseButtons.Right Then
            'Contextmenu anbinden
            pnlWorkArea.ContextMenu = waContextMenu
        End If

        RaiseEvent MouseDown(Me, e)

    End Sub
    ''' <summary>
    ''' Double-click is the only way into move mode; while any object is moving, further
    ''' double-clicks are ignored, so another object can be picked only after the mode ends.
    ''' </summary>
    Private Sub LinieDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        'VERTRIFFT DIE LINIE SO STARTE DEN MODUS DER ZUM BEWEGEN
        If Bewegen = True Then Exit Sub
        Dim Ausgew_Text As cLinie
        Ausgew_Text = CType(sender, cLinie)
        Me.StarteBewegen(Ausgew_Text)
    End Sub
    Private Sub BildDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        'VERTRIFFT DAS BILD SO STARTE DEN MODUS DER ZUM BEWEGEN
        If Bewegen = True Then Exit Sub
        Dim Ausgew_Bild As cPictureBox
        Ausgew_Bild = CType(sender, cPictureBox)
        Me.StarteBewegen(Ausgew_Bild)
    End Sub
    ''' <summary>
    ''' A double-click in a text box selects a word; the selection is cleared on both paths so move
    ''' mode does not begin with highlighted text.
    ''' </summary>
    Private Sub TextDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        'VERTRIFFT DER TEXT SO STARTE DEN MODUS DER ZUM BEWEGEN
        Dim Ausgew_Text As cTextBox
        Ausgew_Text = CType(sender, cTextBox)
        If Bewegen = True Then
            Ausgew_Text.SelectionLength = 0
            Exit Sub
        End If
        Me.StarteBewegen(Ausgew_Text)
        Ausgew_Text.SelectionLength = 0
    End Sub
    ''' <summary>
    ''' Any text change while moving, including typing into the moved box, ends move mode and stores
    ''' its relative bounds.
    ''' </summary>
    Private Sub MyTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'WENN EIN TEXT ÜBER DAS CONTEXTMENU (FONT) VERÄNDERT WURDE MERKEN
        If Bewegen = True Then
            BeendeBewegung()
            Exit Sub
        End If
    End Sub
#End Region

#Region "Steuerelemente auswählen"
    ''' <summary>
    ''' Opens the font dialog with the box's current font and colour; on OK both are copied back,
    ''' and BestimmeRelativePosition stores the new RelativFontSize.
    ''' </summary>
    Private Sub Schriftauswahl(ByVal btm As cTextBox)
        'SCHRIFTART VERÄNDERT
        With FontDialog1
            .Color = btm.ForeColor
            .Font = btm.Font
            .ShowApply = True
            .ShowColor = True
            If .ShowDialog = DialogResult.OK Then
                btm.Font = .Font
                btm.ForeColor = .Color
                Me.BestimmeRelativePosition(btm)

            End If
        End With
    End Sub

    ''' <summary>
    ''' The filter text combines ContextMenuTexte 8 and 9 with fixed patterns. BildAnzeigen runs
    ''' even when the dialog is cancelled, so the current Picture is simply loaded again.
    ''' </summary>
    Private Sub Bildauswahl(ByVal Pic As cPictureBox)
        Dim filename As String = "", strAuswahl As String = ""

        strAuswahl = Me.ContextMenuTexte(8).ToString & " (*.BMP;*.JPG;*.GIF;*.ICO)|*.BMP;*.JPG;*.GIF;*.ICO|" & Me.ContextMenuTexte(9).ToString & "(*.*)|*.*"
        OpenFileDialog1.Filter = strAuswahl
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            filename = OpenFileDialog1.FileName
            'Bild in die Picturebox laden
            Pic.Picture = filename

        End If

        Me.BildAnzeigen(Pic)

    End Sub
    ''' <summary>
    ''' Same dialog for the zone background: the chosen path goes into mPicture, and BildAnzeigen()
    ''' draws it over pnlWorkArea.
    ''' </summary>
    Private Sub Bildauswahl()
        Dim filename As String = "", strAuswahl As String = ""

        strAuswahl = Me.ContextMenuTexte(8).ToString & " (*.BMP;*.JPG;*.GIF;*.ICO)|*.BMP;*.JPG;*.GIF;*.ICO|" & Me.ContextMenuTexte(9).ToString & "(*.*)|*.*"
        OpenFileDialog1.Filter = strAuswahl
        OpenFileDialog1.RestoreDirectory = True
        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            filename = OpenFileDialog1.FileName
            'Bild in die Picturebox laden
            mPicture = filename
        End If


        Me.BildAnzeigen()

    End Sub
#End Region

#Region "Bild in den Hintergrund anzeigen"
    ''' <summary>
    ''' Resolves Pic.Picture to a file, loads it and stores its width-to-height ratio in Proportion.
    ''' A path that does not exist is retried under StartupPath\Layouts with the same file name, so
    ''' old\logo.bmp becomes StartupPath\Layouts\logo.bmp; if that file is missing too, nothing is
    ''' loaded and the current image stays. An empty Picture does nothing.
    ''' </summary>
    Public Sub BildAnzeigen(ByVal Pic As cPictureBox)
        Dim strbild As String
        Try
            If Pic.Picture = "" Then
                strbild = ""
            Else
                strbild = Pic.Picture
            End If

            If strbild.Length > 0 Then
                If IO.File.Exists(strbild) = False Then
                    Dim intpos As Integer, strname As String, strpfad As String
                    'Suchen nach der Position des letzten Backslash
                    intpos = strbild.LastIndexOf("\")


                    ' intpos > 0 needs a backslash after the first character; a bare name such as
                    ' logo.bmp is kept as it is, so FromFile throws and the Catch clears Picture.
                    If intpos > 0 Then
                        strpfad = Application.StartupPath
                        'Backslash abfragen und anhängen
                        If strpfad.EndsWith("\") = False Then strpfad = strpfad & "\"
                        'Dateinamen abschneiden
                        strname = strbild.Substring(intpos)

                        ' Substring from intpos keeps the leading backslash, so none is added
                        ' after Layouts.
                        strbild = strpfad & "Layouts" & strname
                        If IO.File.Exists(strbild) = False Then strbild = ""
                    End If
                End If
            End If

            'Bild mit dem vorhandenen Namen anlegen
            If strbild.Length > 0 Then
                ' Backslashes are swapped for the platform separator; on Windows the path stays
                ' the same.
                Dim Bild As System.Drawing.Image = Image.FromFile(strbild.Replace("\"c, IO.Path.DirectorySeparatorChar))
                ' Example: a 300 by 200 image gives Proportion 1.5, so with ProportionBehalten a
                ' box 40 pixels high becomes 60 wide before its relative bounds are stored again.
                Pic.Proportion = CSng(Bild.Width / Bild.Height)
                If Pic.ProportionBehalten Then
                    Pic.Width = CInt(Pic.Height * Pic.Proportion)
                    Me.BestimmeRelativePosition(Pic)
                End If
                If Not Pic.Image Is Nothing Then Pic.Image = Nothing

                Pic.Image = Bild

            End If
        Catch
            'ERROR=Datei kann nicht geöffnet werden
            Pic.Picture = ""
            ' Any failure, such as an unreadable image file, ends here: Picture has just been
            ' cleared, and ContextMenuTexte(13) is shown as the message.
            MessageBox.Show(ContextMenuTexte(13).ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub
    ''' <summary>
    ''' Uses the same path resolution as the picture overload, applied to the zone's mPicture. The
    ''' image is stretched onto a new bitmap the size of pnlWorkArea and set as its background, so
    ''' each zone resize redraws it at the new size. An empty mPicture leaves the current background
    ''' as it is.
    ''' </summary>
    Public Sub BildAnzeigen()

        Dim strbild As String
        If mPicture = "" Then
            strbild = ""
        Else
            strbild = mPicture
        End If

        Try
            If strbild.Length > 0 Then
                If IO.File.Exists(strbild) = False Then
                    'Bild nicht im Pfad oder relativen Pfad gefunden
                    'Es wird daher versucht im Layout-Verzeichnis den Bildnamen zu suchen

                    'Variablen
                    Dim intpos As Integer, strname As String, strpfad As String
                    'Suchen nach der Position des letzten Backslash
                    intpos = strbild.LastIndexOf("\")


                    If intpos > 0 Then
                        'Der Pfad des Programmes
                        strpfad = Application.StartupPath
                        'Backslash abfragen und anhängen
                        If strpfad.EndsWith("\") = False Then strpfad = strpfad & "\"
                        'Dateinamen abschneiden
                        strname = strbild.Substring(intpos)

                        strbild = strpfad & "Layouts" & strname
                        If IO.File.Exists(strbild) = False Then strbild = ""
                    End If
                End If
            End If

            'Bild mit dem vorhandenen Namen anlegen
            If strbild.Length > 0 Then
                'Bild in Bitmap verstecken
                Dim newBitmap As Bitmap = New Bitmap(pnlWorkArea.Width, pnlWorkArea.Height)
                ' Drawing into a bitmap of the panel's size fills the panel without keeping the
                ' image's aspect ratio; a panel with zero width or height makes the Bitmap
                ' constructor throw, which ends in the Catch and clears mPicture.
                Graphics.FromImage(newBitmap).DrawImage(System.Drawing.Image.FromFile(strbild.Replace("\"c, IO.Path.DirectorySeparatorChar)), 0, 0, pnlWorkArea.Width, pnlWorkArea.Height)
                If Not pnlWorkArea.BackgroundImage Is Nothing Then pnlWorkArea.BackgroundImage = Nothing
                pnlWorkArea.BackgroundImage = newBitmap
            End If
        Catch
            'ERROR=Datei kann nicht geöffnet werden
            mPicture = ""
            ' The error path mirrors the picture overload: the name is dropped and message 13 is
            ' shown.
            MessageBox.Show(ContextMenuTexte(13).ToString, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
#End Region

#Region "BEWEGEN"
    ''' <summary>
    ''' BewegenBeenden is raised first so listeners drop any earlier selection before BewegenStart
    ''' announces the new one. CMouseDown is removed before it is added, so an object that enters
    ''' move mode again still has the handler once; it is not removed when the mode ends, which is
    ''' why CMouseDown checks Bewegen.
    ''' </summary>
    Private Sub StarteBewegen(ByVal btm As Control)
        'WENN EINE FREIGABE FÜR NEUE BEWEGUNG ERTEILT WURDE (MAUSTASTE UND EREIGNIS DOUBLECLICK NACH AUSWAHL LINIE BZW. BILD
        'WIRD DER MODUS FÜR BEWEGEN EINGESCHALTET

        RaiseEvent BewegenBeenden(Me)
        'VERAARBEITEN DES ARGUMENTES (LINIE ODER BILD) DAFÜR DAS PRIVATE CONTROL ZUWEISEN
        BewegenObjekt = btm

        'MOUSEDOWN ANBINDEN
        RemoveHandler BewegenObjekt.MouseDown, New MouseEventHandler(AddressOf CMouseDown)
        AddHandler BewegenObjekt.MouseDown, New MouseEventHandler(AddressOf CMouseDown)

        'Platziere die Anfasser um das Objekt
        PlatziereDieAnfasserUmDasObjekt()

        'AUSLÖSE GANZES BILD FÜR BEWEGEN MITTEILEN
        btm.Cursor = Cursors.SizeAll
        ' Bewegen is set only after the handles are placed; that placement is already shielded by
        ' AnfasserPlatzieren.
        Bewegen = True

        'Mitteilen das Bewegen gestartet
        RaiseEvent BewegenStart(Me)

    End Sub

    ''' <summary>
    ''' Can be called with nothing selected: the flag is cleared, BewegenBeenden is raised and the
    ''' handles are hidden in every case. For a selected object, its current pixel bounds become its
    ''' relative bounds, which also makes it visible and focused.
    ''' </summary>
    Private Sub BeendeBewegung()
        'BETRIFFT DAS AUF TOP LEVEL SETZEN DER GUI SOWIE DEN UNSICHTBAREN ANFASSER

        'Bewegen aufheben
        Bewegen = False
        'Mitteilen das Bewegen beendet ist
        RaiseEvent BewegenBeenden(Me)
        If BewegenObjekt Is Nothing = False Then
            BestimmeRelativePosition(BewegenObjekt)
            BewegenObjekt.Cursor = Cursors.Default
            BewegenObjekt = Nothing
        End If
        AnfasserAbschalten()
    End Sub

    ''' <summary>
    ''' Puts each handle just outside BewegenObjekt by Tag: 1 top-left and 2 top-right corner, 3
    ''' bottom-right and 4 bottom-left corner, 5 below and 6 above the horizontal middle, 7 left and
    ''' 8 right of the vertical middle. Each handle's position is then saved in RettTopPos and
    ''' RettLeftPos as the base for measuring the next drag step.
    ''' </summary>
    Private Sub PlatziereDieAnfasserUmDasObjekt()
        'ZU BEWEGENDES OBJEKT
        'ALLE 8 ANFASSER WERDEN NACH DEM Tag Eigenschaft KORREKT PLATZIERT

        AnfasserPlatzieren = True 'ANZEIGE DAFÜR DASS ANFASSER BEARBEITET WERDEN

        ' Lines get no bottom-corner handles: tags 3 and 4 are neither moved nor made visible, and
        ' the other six still appear.
        Dim MitteVerhindern As Boolean = True 'MERKER ZUM TESTEN OB ES SICH UM EIN LINIENOBJEKT HANDELT
        If TypeOf BewegenObjekt Is cLinie Then MitteVerhindern = False
        With BewegenObjekt
            Dim Anfass As Integer = 0 'ORIENTIERT SICH AN DEN Tag WERTEN IN DER INITIALSIERUNG
            For Each al As cAnfasser In AnfasserArray
                Anfass = CInt(al.Tag)
                Select Case Anfass
                    Case 1
                        al.Top = .Top - al.Height
                        al.Left = .Left - al.Width
                        al.Visible = True
                    Case 2
                        al.Top = .Top - al.Height
                        al.Left = .Left + .Width
                        al.Visible = True
                    Case 3
                        If MitteVerhindern = True Then
                            al.Top = .Top + .Height
                            al.Left = .Left + .Width
                            al.Visible = True
                        End If
                    Case 4
                        If MitteVerhindern = True Then
                            al.Top = .Top + .Height
                            al.Left = .Left - al.Width
                            al.Visible = True
                        End If
                    Case 5
                        al.Top = .Top + .Height
                        ' Example with 5 pixel handles and an object at Left 100, Top 50, 200 by
                        ' 30: tag 5 goes to Top 80, Left 100 + CInt(97.5) = 198, and tag 7 to Top
                        ' 50 + CInt(12.5) = 62, because CInt rounds halves to the even number.
                        al.Left = .Left + CInt((.Width / 2) - (al.Width / 2))
                        al.Visible = True
                    Case 6
                        al.Top = .Top - al.Height
                        al.Left = .Left + CInt((.Width / 2) - (al.Width / 2))
                        al.Visible = True
                    Case 7
                        al.Top = .Top + CInt((.Height / 2) - (al.Height / 2))
                        al.Left = .Left - al.Width
                        al.Visible = True
                    Case 8
                        al.Top = .Top + CInt((.Height / 2) - (al.Height / 2))
                        al.Left = .Left + .Width
                        al.Visible = True
                End Select
                'Retour Position sichern
                al.RettTopPos = al.Top
                al.RettLeftPos = al.Left
            Next

        End With
        AnfasserPlatzieren = False 'ANZEIGE DAFÜR DASS ANFASSER PLATZIETRT WORDEN
    End Sub

    ''' <summary>
    ''' Hides the handles but keeps their positions and saved values; the next placement overwrites
    ''' both.
    ''' </summary>
    Private Sub AnfasserAbschalten()
        'SCHALTET ALLE ANFASSER UNSICHTBAR
        For Each al As cAnfasser In AnfasserArray
            al.Visible = False
        Next
    End Sub

#Region "MAUSE"

    ''' <summary>
    ''' Wired to every handle's MouseUp; resets the flag set in AnfasserMouseDown.
    ''' </summary>
    Private Sub allMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'SETZTE BESTÄTIGUNG AUF FALSE WENN MOUSEUP GRFEUERT
        MausDown = False
    End Sub

    ''' <summary>
    ''' Moves the selected object: the handles are hidden, capture is released and the object gets
    ''' the caption-click message, so Windows drags the control with the mouse. Each drag step
    ''' raises the object's LocationChanged, which AllLocationChanged treats as a plain move; the
    ''' handles are placed again once SendMessage returns.
    ''' </summary>
    Private Sub CMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'MOVE
        If Not (BewegenObjekt Is Nothing) And Bewegen Then
            AnfasserAbschalten()
            ReleaseCapture()
            SendMessage(BewegenObjekt.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
            PlatziereDieAnfasserUmDasObjekt()
        End If
    End Sub

    ''' <summary>
    ''' Runs the same system drag on the handle itself; the resize comes from the handle's
    ''' LocationChanged events, not from this method.
    ''' </summary>
    Private Sub AnfasserMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'SIZE
        'AUSLÖSEN DER REAKTION AUF MAUSEREIGNISSE WENN EINE BEWEGUNG AKTIV IST
        If Not (BewegenObjekt Is Nothing) And Bewegen Then
            MausDown = True
            Dim a1 As cAnfasser
            a1 = CType(sender, cAnfasser)
            ReleaseCapture()
            SendMessage(a1.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If

    End Sub

    ''' <summary>
    ''' Any click on the empty panel ends move mode; when none is active, this just raises
    ''' BewegenBeenden and hides the handles.
    ''' </summary>
    Private Sub pnlWorkArea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.Click
        'WENN IM WORKAREA IRGENDWOHIN GEKLICKT WIRD SOLL DER MODUS DER BEWEGUNG BEENDET WERDEN
        BeendeBewegung()

    End Sub

    ''' <summary>
    ''' Shared LocationChanged handler of the handles and of all objects, skipped while
    ''' AnfasserPlatzieren is set. With a handle as sender, the handle's shift from its saved
    ''' position is applied to the edges it stands for. With the object as sender nothing is
    ''' resized, and only the type rules for lines and pictures below are applied.
    ''' </summary>
    Private Sub AllLocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'AUSLÖSEN DER REAKTION AUF MAUSEREIGNISSE WENN EINE BEWEGUNG AKTIV IST
        If Not AnfasserPlatzieren Then
            ' Setting BewegenObjekt's Top or Left below raises its LocationChanged again; this
            ' guard makes that nested call return at once instead of recursing.
            If Not _AllLocationChanged Then
                _AllLocationChanged = True
                Me.SuspendLayout()
                If Not (BewegenObjekt Is Nothing) And Bewegen Then
                    ' The object is hidden while width, height and position change one after
                    ' another, and shown again before the handles follow.
                    BewegenObjekt.Visible = False
                    'ANFASSER VERÄNDERT DIES MACHT EINIGES AUSZURECHNEN
                    Dim Anfass As Integer
                    If TypeOf sender Is cAnfasser Then
                        Dim a1 As cAnfasser = CType(sender, cAnfasser)
                        'NACH Tag WERTEN UMRECHNEN UM AUFZULÖSEN WAS ZU TUN IST
                        Anfass = CInt(a1.Tag)
                        Select Case Anfass
                            ' Top-left: with the handle dragged from its saved (95,45) to (85,40),
                            ' the width grows by 10 and the height by 5, and the object's corner
                            ' moves to (90,45), just inside the handle.
                            Case 1
                                'LINKS OBEN
                                'Berechnen der benötigten Breite
                                'Berechnen der benötigten Höhe
                                BewegenObjekt.Width += a1.RettLeftPos - a1.Left
                                BewegenObjekt.Height += a1.RettTopPos - a1.Top
                                BewegenObjekt.Top = a1.Top + a1.Height
                                BewegenObjekt.Left = a1.Left + a1.Width
                            ' Top-right: a drag to the right adds the shift to the width and a
                            ' drag upward adds to the height; if the handle passes left of the
                            ' object's left edge, the width collapses to 0, is raised to 4 below,
                            ' and the object is moved to the left of the handle.
                            Case 2
                                'RECHTS OBEN
                                'Berechnen der benötigten Breite
                                'Berechnen der benötigten Höhe
                                BewegenObjekt.Width -= a1.RettLeftPos - a1.Left
                                BewegenObjekt.Height += a1.RettTopPos - a1.Top
                                BewegenObjekt.Top = a1.Top + a1.Height
                                If a1.Left + a1.Width < BewegenObjekt.Left Then
                                    BewegenObjekt.Width = 0
                                    BewegenObjekt.Left = a1.Left - a1.Width

                                End If
                            ' Tag 3 sits at the bottom-right corner, so both shifts change the
                            ' size while the top-left corner stays: a drag from (300,80) to
                            ' (310,90) adds 10 to width and height.
                            Case 3
                                'LINKS UNTEN
                                'Berechnen der benötigten Breite
                                'Berechnen der benötigten Höhe
                                BewegenObjekt.Width -= a1.RettLeftPos - a1.Left
                                BewegenObjekt.Height -= a1.RettTopPos - a1.Top
                            ' Tag 4 sits at the bottom-left corner: a leftward drag widens the
                            ' object and puts its left edge at the handle's right side, and a
                            ' downward drag adds height; if the handle goes above the object's
                            ' top, the height collapses and the object moves above the handle.
                            Case 4
                                'RECHTS UNTEN
                                'Berechnen der benötigten Breite
                                'Berechnen der benötigten Höhe
                                BewegenObjekt.Width += a1.RettLeftPos - a1.Left
                                BewegenObjekt.Height -= a1.RettTopPos - a1.Top
                                If a1.Top + a1.Height < BewegenObjekt.Top Then
                                    BewegenObjekt.Height = 0
                                    BewegenObjekt.Top = a1.Top - a1.Height
                                End If
                                BewegenObjekt.Left = a1.Left + a1.Width
                            ' Tag 5 is below the middle, so only the height follows its vertical
                            ' shift.
                            Case 5
                                'UNTERER MITTLERE ANFASSER
                                'Berechnen der benötigten Höhe
                                BewegenObjekt.Height -= a1.RettTopPos - a1.Top
                            ' Tag 6 is above the middle: moving it up by 10 adds 10 to the height
                            ' and puts the top directly below the handle.
                            Case 6
                                'OBERER MITTLERE ANFASSER
                                'Berechnen der benötigten Höhe
                                BewegenObjekt.Height += a1.RettTopPos - a1.Top
                                BewegenObjekt.Top = a1.Top + a1.Height
                            ' Example: saved Left 95 with the object at Left 100; dragging the
                            ' handle to 85 adds 10 to the width and puts the left edge at 90, so
                            ' the right edge stays where it was.
                            Case 7
                                'Linker mittlerer Anfasser
                                BewegenObjekt.Width += a1.RettLeftPos - a1.Left
                                BewegenObjekt.Left = a1.Left + a1.Width
                            ' Tag 8 stands at the right edge: its shift goes straight into the
                            ' width, with the same collapse rule as tag 2.
                            Case 8
                                'Rechter Mittlerer Anfasser
                                BewegenObjekt.Width -= a1.RettLeftPos - a1.Left
                                If a1.Left + a1.Width < BewegenObjekt.Left Then
                                    BewegenObjekt.Width = 0
                                    BewegenObjekt.Left = a1.Left - a1.Width
                                End If
                        End Select

                        'Minimum Höhe bzw. Breite festlegen damit Bediebarkeit gegeben
                        If BewegenObjekt.Height = 0 Then BewegenObjekt.Height = 4
                        ' Only an exact zero is raised to 4, so the object can still be grabbed
                        ' after a collapse.
                        If BewegenObjekt.Width = 0 Then BewegenObjekt.Width = 4
                        ' A nonzero Anfass re-places the handles below, which also refreshes their
                        ' saved positions, so the next LocationChanged measures its shift from
                        ' here and not from where the drag began.
                        Anfass = CInt(a1.Tag)
                    Else
                        ' A plain object move leaves Anfass at 0, so the handles wait for
                        ' CMouseDown to place them after the drag.
                        Anfass = 0
                    End If
                    'LINIE MIT LINIENHÖHE ABGLEICHEN
                    If TypeOf BewegenObjekt Is cLinie Then
                        ' A line's height is forced back to LinienBreite, so vertical handle drags
                        ' never change its thickness.
                        BewegenObjekt.Height = CType(BewegenObjekt, cLinie).LinienBreite
                        'Prüfen ob es sich bei dem Objekt um eine Picturebox handelt
                    ElseIf TypeOf BewegenObjekt Is cPictureBox Then
                        Dim MyPic As cPictureBox = CType(BewegenObjekt, cPictureBox)
                        ' With a picture set and ProportionBehalten on, the width is recomputed
                        ' from the new height, so a corner drag ends with the ratio restored:
                        ' height 40 and Proportion 1.5 give width 60.
                        If MyPic.Picture.Trim.Length > 0 AndAlso _
                            MyPic.Picture.ToString.Length > 0 AndAlso _
                            MyPic.ProportionBehalten Then
                            MyPic.Width = CInt(MyPic.Height * MyPic.Proportion)
                        End If
                    End If
                    BewegenObjekt.Visible = True
                    'Position neu berechnen
                    If Anfass > 0 Then PlatziereDieAnfasserUmDasObjekt()
                    'Anzeigen der Position in der Statusbar
                    SizeAnzeigen(BewegenObjekt)
                End If
                ' ResumeLayout and the guard reset run for every call that got past the guard,
                ' also when no move is active.
                Me.ResumeLayout()
                _AllLocationChanged = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Re-entrancy guard for AllLocationChanged; True only while one call is running.
    ''' </summary>
    Private _AllLocationChanged As Boolean

    ''' <summary>
    ''' Attaches the menu that fits the hovered object's type and raises ZoneSize for it, so the
    ''' owner can show its position; other sender types keep their menu.
    ''' </summary>
    Private Sub AllMouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

        If TypeOf sender Is cTextBox Then
            CType(sender, cTextBox).ContextMenu = txContextMenu
        ElseIf TypeOf sender Is cPictureBox Then
            CType(sender, cPictureBox).ContextMenu = pbContextMenu
        ElseIf TypeOf sender Is cLinie Then
            CType(sender, cLinie).ContextMenu = liContextMenu
        End If

        'ANZEIGEN DER POSITION
        Dim ctl As Control
        ctl = CType(sender, Control)
        SizeAnzeigen(ctl)
    End Sub
    ''' <summary>
    ''' Does the same menu attachment when an object gets focus, for example by Tab, and clears any
    ''' text selection in a text box.
    ''' </summary>
    Private Sub AllEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        'BEI EINTRITT IN DAS ELEMENT CONTEXTMENU ANBINDEN
        If TypeOf sender Is cTextBox Then
            Dim btm As cTextBox = CType(sender, cTextBox)
            btm.ContextMenu = txContextMenu
            btm.SelectionLength = 0
        ElseIf TypeOf sender Is cPictureBox Then
            CType(sender, cPictureBox).ContextMenu = pbContextMenu
        ElseIf TypeOf sender Is cLinie Then
            CType(sender, cLinie).ContextMenu = liContextMenu
        End If

    End Sub
    ''' <summary>
    ''' Raises ZoneSize with the control itself; the listener reads the bounds from it.
    ''' </summary>
    Private Sub SizeAnzeigen(ByVal ctl As Control)
        'ÜBERGIBT DIE ANZAHL DER PIXEL IN EINER STRUKTUR
        'DA SICH DIE OBERE KANTE AUF DER Z-ACHSE BEFINDET MUSS DIE HÖHE EBENFALLS NICHT DURCHMULTIPLIZIERT WERDEN
        Dim ctlsize As Drawing.Rectangle
        ctlsize.X = ctl.Left
        ctlsize.Y = ctl.Top
        ctlsize.Width = ctl.Width
        ctlsize.Height = ctl.Height
        RaiseEvent ZoneSize(ctl)
    End Sub

#End Region

#End Region

#Region "RELATIVE POSITION BERECHNEN"

    ''' <summary>
    ''' Converts the object's pixel bounds into fractions of pnlWorkArea, the inverse of
    ''' PlatziereRelativePosition. Example: panel 400 by 600, object at Left 100, Top 150, 200 by 30
    ''' gives RelativLeft 0.25, RelativTop 0.25, RelativWidth 0.5, RelativHeight 0.05, and a 12 pt
    ''' text box gets RelativFontSize 0.02. The object ends visible and focused, which is what shows
    ''' newly created objects.
    ''' </summary>
    Private Sub BestimmeRelativePosition(ByVal btm As Control)
        'Relative Position bestimmen, Objekt muss die Zone komplett abdecken
        'MUSS AUFGRUND VON SUPPLEMETIERUNG AUFRUFBAR SEIN

        btm.Visible = False

        ' A minimum of 1 pixel keeps the stored width and height fractions above zero.
        If btm.Height < 1 Then btm.Height = 1
        If btm.Width < 1 Then btm.Width = 1

        ' Dividing with / gives a Double; a panel of zero height or width yields infinity or NaN
        ' rather than an exception.
        Dim R_Top As Single = CSng(btm.Top / pnlWorkArea.Height)
        Dim R_Left As Single = CSng(btm.Left / pnlWorkArea.Width)
        Dim R_Width As Single = CSng(btm.Width / pnlWorkArea.Width)
        Dim R_Height As Single = CSng(btm.Height / pnlWorkArea.Height)
        'eingestellte Relative Position speichern
        If TypeOf btm Is cTextBox Then
            With CType(btm, cTextBox)
                .RelativLeft = R_Left
                .RelativTop = R_Top
                .RelativHeight = R_Height
                .RelativWidth = R_Width
                .RelativFontSize = btm.Font.Size / pnlWorkArea.Height
            End With
        ElseIf TypeOf btm Is cPictureBox Then
            With CType(btm, cPictureBox)
                .RelativLeft = R_Left
                .RelativTop = R_Top
                .RelativHeight = R_Height
                .RelativWidth = R_Width
            End With
        ElseIf TypeOf btm Is cLinie Then
            With CType(btm, cLinie)
                .RelativLeft = R_Left
                .RelativTop = R_Top
                .RelativHeight = R_Height
                .RelativWidth = R_Width
            End With
        End If

        btm.Visible = True
        btm.Focus()
    End Sub
#End Region

#Region "ON RESIZE"

    ''' <summary>
    ''' Walks every control on the panel, handles included; PlatziereRelativePosition changes only
    ''' the three object types, and only when Zoom is on.
    ''' </summary>
    Private Sub pnlWorkArea_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.Resize

        Dim DruckObject As Control 'Zum Durchlaufen der Druckelemente
        For Each DruckObject In pnlWorkArea.Controls
            PlatziereRelativePosition(DruckObject)
        Next
    End Sub

    Private Sub pnlWorkArea_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Private Sub pnlWorkArea_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.MouseHover
        RaiseEvent MouseHover(Me, e)
    End Sub

    ''' <summary>
    ''' Turns stored fractions back into pixels for the current panel size. Example: fractions 0.25,
    ''' 0.25, 0.5, 0.05 on a panel grown to 800 by 1200 give Left 200, Top 300, width 400, height
    ''' 60, and RelativFontSize 0.02 gives a 24 pt font.
    ''' </summary>
    Private Sub PlatziereRelativePosition(ByVal DruckObject As Control)
        If mZoom Then
            If TypeOf DruckObject Is cTextBox Then
                Dim btm As cTextBox = CType(DruckObject, cTextBox)
                btm.Left = (CInt(pnlWorkArea.Width * btm.RelativLeft))

                btm.Top = (CInt(pnlWorkArea.Height * btm.RelativTop))
                btm.Height = (CInt(pnlWorkArea.Height * btm.RelativHeight))

                btm.Width = (CInt(pnlWorkArea.Width * btm.RelativWidth))

                ' Scaled sizes below 6 pt become 6; the stored RelativFontSize itself stays
                ' unchanged.
                Dim Fsize As Single = (pnlWorkArea.Height * btm.RelativFontSize)
                'Mindestgröße der Schrift
                If Fsize < 6 Then Fsize = 6
                ' The font is rebuilt in its own style, so a bold or italic style chosen in the
                ' font dialog is kept after scaling.
                Dim neuFont As Font = New Font(btm.Font.Name, Fsize, btm.Font.Style, GraphicsUnit.Point, CType(0, Byte))
                btm.Font = neuFont
            ElseIf TypeOf DruckObject Is cPictureBox Then
                With CType(DruckObject, cPictureBox)
                    'Höhe muss feststehen, da durch Bildgröße skaliert wird
                    .Left = CInt(pnlWorkArea.Width * .RelativLeft)
                    .Top = CInt(pnlWorkArea.Height * .RelativTop)
                    ' Height is set before width because, with ProportionBehalten and a picture
                    ' set, the width is derived from it: height 60 and Proportion 1.5 give width
                    ' 90.
                    .Height = CInt(pnlWorkArea.Height * .RelativHeight)
                    If .ProportionBehalten Then
                        'Wenn ein Bild vorhanden ist Größe anpassen
                        If .Picture <> "" Then
                            .Width = CInt(.Height * .Proportion)
                        Else
                            .Width = CInt(pnlWorkArea.Width * .RelativWidth)
                        End If
                    Else
                        .Width = CInt(pnlWorkArea.Width * .RelativWidth)
                    End If

                End With
            ElseIf TypeOf DruckObject Is cLinie Then
                With CType(DruckObject, cLinie)
                    .Left = CInt(pnlWorkArea.Width * .RelativLeft)
                    .Top = CInt(pnlWorkArea.Height * .RelativTop)
                    ' A line's thickness stays at LinienBreite pixels at any panel size; only its
                    ' position and length scale.
                    .Height = (.LinienBreite)
                    .Width = CInt(pnlWorkArea.Width * .RelativWidth)
                End With
            End If
        End If

    End Sub

#End Region

#Region "EIGENSCHAFTEN"
    ''' <summary>
    ''' Stored only; nothing in this class reads it.
    ''' </summary>
    Public Property NichtDrucken() As Boolean
        Get
            Return mNichtDrucken
        End Get
        Set(ByVal Value As Boolean)
            mNichtDrucken = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting Picture redraws the panel background at once through BildAnzeigen(); a file that
    ''' fails to load clears it again there.
    ''' </summary>
    Public Property Picture() As String
        Get

            Return mPicture
        End Get
        Set(ByVal Value As String)
            mPicture = Value
            'Bild Anzeigen
            Me.BildAnzeigen()
        End Set
    End Property

    ''' <summary>
    ''' Changing it does not touch existing text boxes; only the zone menu's properties entry copies
    ''' it to them, and new text boxes take it when they are created.
    ''' </summary>
    Public Property ZonenTyp() As Integer
        Get
            Return mZonenTyp
        End Get
        Set(ByVal Value As Integer)
            mZonenTyp = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the list held by the zone itself, so changes made through it affect the zone's own
    ''' record of its objects.
    ''' </summary>
    Public ReadOnly Property Druckobjekte() As ArrayList
        Get
            Return mDruckobjekte
        End Get
    End Property

    ''' <summary>
    ''' Stored only; nothing in this class reads it.
    ''' </summary>
    Public Property FixBreite() As Boolean
        Get
            Return mFixBreite
        End Get
        Set(ByVal Value As Boolean)
            mFixBreite = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows the setting as a single border on pnlWorkArea.
    ''' </summary>
    Public Property Frame() As Boolean
        Get
            Return mFrame
        End Get
        Set(ByVal Value As Boolean)
            mFrame = Value
            If mFrame Then
                pnlWorkArea.BorderStyle = BorderStyle.FixedSingle
            Else
                pnlWorkArea.BorderStyle = BorderStyle.None
            End If
        End Set
    End Property
    ''' <summary>
    ''' Fills pnlWorkArea at once; a background picture drawn by BildAnzeigen() is painted over it.
    ''' </summary>
    Public Property FillColor() As Color
        Get
            Return mFillColor
        End Get
        Set(ByVal Value As Color)
            mFillColor = Value
            pnlWorkArea.BackColor = mFillColor
        End Set
    End Property
    ''' <summary>
    ''' The zone's Relativ values are plain storage; unlike the objects' values, nothing here
    ''' computes them from a panel.
    ''' </summary>
    Public Property RelativLeft() As Single
        'Ermittelter Wert für relative Position wenn Zoomeigenschaft =False
        Get
            Return mRelativLeft
        End Get
        Set(ByVal Value As Single)
            mRelativLeft = Value
        End Set
    End Property
    Public Property RelativTop() As Single
        'Ermittelter Wert für relative Position wenn Zoomeigenschaft =False
        Get
            Return mRelativTop
        End Get
        Set(ByVal Value As Single)
            mRelativTop = Value
        End Set
    End Property
    Public Property RelativHeight() As Single
        'Ermittelter Wert für relative Höhe wenn Zoomeigenschaft =False
        Get
            Return mRelativHeight
        End Get
        Set(ByVal Value As Single)
            mRelativHeight = Value
        End Set
    End Property
    Public Property RelativWidth() As Single
        'Ermittelter Wert für relative Breite wenn Zoomeigenschaft =False
        Get
            Return mRelativWidth
        End Get
        Set(ByVal Value As Single)
            mRelativWidth = Value
        End Set
    End Property
    ''' <summary>
    ''' Read by PlatziereRelativePosition on every panel resize; while False, objects keep their
    ''' pixel bounds.
    ''' </summary>
    Public Property Zoom() As Boolean
        'Merker ob automatisch vergrößert bzw. verkleinert werden soll
        'ist auf True zu stellen wenn Pixel in eine reale Größe transformiert werden sollen
        Get
            Return mZoom
        End Get
        Set(ByVal Value As Boolean)
            mZoom = Value
        End Set
    End Property

#End Region

#Region "BEHAFTUNG NEUER STEUERELEMENTE"

    ''' <summary>
    ''' Creates a line with the same menu and handlers as CreateLinienObjekt, but sets no bounds or
    ''' relative values and leaves it hidden, so placing and showing it is up to the caller.
    ''' </summary>
    Public Function AddNewLine() As cLinie
        'LINIE
        Dim mkrZusatz As New cLinie
        With mkrZusatz
            .Visible = False
            .ContextMenu = liContextMenu
            AddHandler .DoubleClick, AddressOf LinieDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter

        End With
        pnlWorkArea.Controls.Add(mkrZusatz)
        mDruckobjekte.Add(mkrZusatz)
        Return mkrZusatz

    End Function

    ''' <summary>
    ''' Works like AddNewLine for pictures: border, colour and bounds are not set here, and the box
    ''' stays hidden.
    ''' </summary>
    Public Function AddNewBild() As cPictureBox
        'BILD
        Dim mkrZusatz As New cPictureBox
        With mkrZusatz
            .Visible = False
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = pbContextMenu
            AddHandler .DoubleClick, AddressOf BildDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter
        End With
        pnlWorkArea.Controls.Add(mkrZusatz)
        mDruckobjekte.Add(mkrZusatz)
        Return mkrZusatz
    End Function

    ''' <summary>
    ''' Gives the same look and handlers as CreateTextObjekt, but no bounds, no ZonenTyp and no
    ''' relative values; the box stays as created.
    ''' </summary>
    Public Function AddNewText() As cTextBox
        'TEXT
        Dim mkrZusatz As New cTextBox(Me.txContextMenu)
        With mkrZusatz
            .BackColor = Color.Beige
            .Multiline = True
            .WordWrap = True
            .AutoSize = True
            .AcceptsReturn = True
            .AcceptsTab = True
            .BorderStyle = BorderStyle.FixedSingle
            AddHandler .DoubleClick, AddressOf TextDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .Enter, AddressOf AllEnter

        End With
        pnlWorkArea.Controls.Add(mkrZusatz)
        mDruckobjekte.Add(mkrZusatz)
        Return mkrZusatz
    End Function

#End Region

#Region "VON EXTERN ANSPRECHBARE KEY BEWEGUNGEN"
    ''' <summary>
    ''' Lets the owner end move mode; does nothing when no object is moving.
    ''' </summary>
    Public Sub BewegenStop()
        If Bewegen Then BeendeBewegung()
    End Sub

    ''' <summary>
    ''' Applies an arrow key to the object in move mode; the key handling lives in the owner, which
    ''' passes its KeyEventArgs here. Relative bounds are not stored per key press, only when move
    ''' mode ends.
    ''' </summary>
    Public Sub KeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        'TASTEN KÖNNEN VON EXTERN ÜBERGEBEN WERDEN UM OBJEKT ZU VERÄNDERN
        If Not (BewegenObjekt Is Nothing) Then
            ' The flag keeps AllLocationChanged from reacting while the bounds change below.
            AnfasserPlatzieren = True
            With BewegenObjekt
                ' Ctrl+Shift grows the object by one pixel toward the arrow: Left moves the left
                ' edge out and Up moves the top edge out, while Right and Down add to width or
                ' height.
                If e.Control And e.Shift Then
                    'STRG+TASTE SIZE ANFASSER RECHTS EINE PIXEL VERKLEINERN; BREITE + 1
                    'STRG+TASTE SIZE ANFASSER LINKS EINE PIXEL VERKLEINERN; BREITE -1
                    'STRG+TASTE SIZE ANFASSER OBEN EINE PIXEL VERKLEINERN; HÖHE + 1
                    'STRG+TASTE SIZE ANFASSER UNTEN EINE PIXEL VERKLEINERN; HÖHE - 1
                    Select Case e.KeyCode
                        Case Keys.Right
                            .Width += 1
                        Case Keys.Left
                            .Left -= 1
                            .Width += 1
                        Case Keys.Up
                            .Top -= 1
                            .Height += 1
                        Case Keys.Down
                            .Height += 1
                    End Select
                ElseIf e.Control Then
                    'STRG+TASTE SIZE ANFASSER LINKS EINE PIXEL VERGRÖSSERN; BREITE - 1
                    'STRG+TASTE SIZE ANFASSER RECHTS EINE PIXEL VERGRÖSSERN; LINKS+1; BREITE - 1
                    'STRG+TASTE SIZE ANFASSER UNTEN EINE PIXEL VERGRÖSSERN, OBEN + 1; HÖHE - 1
                    'STRG+TASTE SIZE ANFASSER OBEN EINE PIXEL VERGRÖSSERN; HÖHE - 1
                    Select Case e.KeyCode
                        ' Ctrl alone shrinks by one pixel: Left and Up pull in the right and
                        ' bottom edges, while Right and Down push in the left and top edges.
                        Case Keys.Left
                            .Width -= 1
                        Case Keys.Right
                            .Left += 1
                            .Width -= 1
                        Case Keys.Down
                            .Top += 1
                            .Height -= 1
                        Case Keys.Up
                            .Height -= 1
                    End Select
                Else
                    'PFEILTASTEN EINE PIXEL MOVE
                    Select Case e.KeyCode
                        ' Without modifiers the arrows move the object by one pixel and leave its
                        ' size unchanged.
                        Case Keys.Left
                            .Left -= 1
                        Case Keys.Right
                            .Left += 1
                        Case Keys.Down
                            .Top += 1
                        Case Keys.Up
                            .Top -= 1
                    End Select
                End If
            End With
            'AUFBEREITUNG ANFASSER
            AnfasserPlatzieren = False
            ' The handles follow the new bounds, and ZoneSize reports them.
            PlatziereDieAnfasserUmDasObjekt()
            SizeAnzeigen(BewegenObjekt)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' A resize of the zone redraws its background picture at pnlWorkArea's current size.
    ''' </summary>
    Private Sub cZone_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Me.BildAnzeigen()
    End Sub

    ''' <summary>
    ''' Closes the four property forms created in Load; the checks cover a zone disposed before Load
    ''' ran.
    ''' </summary>
    Private Sub cZone_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If PropZone IsNot Nothing Then PropZone.Close()
        If PropText IsNot Nothing Then PropText.Close()
        If PropBild IsNot Nothing Then PropBild.Close()
        If PropLinie IsNot Nothing Then PropLinie.Close()
    End Sub

    ''' <summary>
    ''' Caption list read by index: entries 0, 1 and 3 to 14 are used for menu items, the file
    ''' dialog filter and the load error text.
    ''' </summary>
    Public ContextMenuTexte As System.Collections.ArrayList
    ''' <summary>
    ''' One resize handle: a PictureBox that remembers where code last placed it, so
    ''' AllLocationChanged can measure how far the user has dragged it.
    ''' </summary>
    Protected Class cAnfasser
        Inherits System.Windows.Forms.PictureBox
#Region "RETOUR POSITION TOP UND LEFT"
        Public Sub New()
            MyBase.New()
        End Sub
        Private mRettLeftPos As Integer
        ''' <summary>
        ''' Saved by PlatziereDieAnfasserUmDasObjekt after each placement; its difference to Left is
        ''' the horizontal drag step.
        ''' </summary>
        Public Property RettLeftPos() As Integer
            Get
                Return mRettLeftPos
            End Get
            Set(ByVal Value As Integer)
                mRettLeftPos = Value
            End Set
        End Property
        Private mRettTopPos As Integer
        ''' <summary>
        ''' The vertical counterpart of RettLeftPos; its difference to Top is the vertical drag
        ''' step.
        ''' </summary>
        Public Property RettTopPos() As Integer
            Get
                Return mRettTopPos
            End Get
            Set(ByVal Value As Integer)
                mRettTopPos = Value
            End Set
        End Property

#End Region

    End Class
    ''' <summary>
    ''' Passed unchanged to PropZone.StarteForm; nothing else here reads it.
    ''' </summary>
    Public ZonenTypen As ArrayList 'Zonentypen zuweisen
    ''' <summary>
    ''' Set only by the two-argument constructor; it adds the KillMe menu entry and is passed on to
    ''' the zone properties form.
    ''' </summary>
    Private mService As Boolean = False
#End Region
End Class
#End Region
