''' <summary>
''' Provides the design surface for one zone of a print layout: a work-area panel where text,
''' variable, picture, line and barcode objects are created, moved and resized. Objects come in
''' through the right-click work-area menu or the public AddCtl methods. Each one is added both to
''' pnlWorkArea and to mDruckobjekte, and gets shared focus, hover, key and location handlers.
''' Double-clicking an object sets BewegenObjekt and Bewegen and shows eight grab handles around it.
''' A native caption-drag message moves the object or a handle, and AllLocationChanged turns handle
''' movement into a size change. Copy menu entries keep one source object in a Save field, and the
''' paste entry builds a new object from it at the last mouse-down position.
''' </summary>
Public Class cGruppenZone

    ''' <summary>
    ''' InitializeComponent must run first because it creates pnlWorkArea, FontDialog1 and
    ''' OpenFileDialog1, which every other member of the class uses.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised through SizeAnzeigen with the affected object as sender whenever an object is
    ''' created, copied, hovered, dragged, resized or nudged, so the host can show its current
    ''' position and size.
    ''' </summary>
    Public Event ZoneSize(ByVal sender As Control)
    ''' <summary>
    ''' Raised with Me for the zone's own properties, or with a placed object for that object's
    ''' properties; this class opens no property editor itself and leaves that to the listener.
    ''' </summary>
    Public Event EditProperty(ByVal sender As Control)
    ''' <summary>
    ''' Raised from AllGotFocus whenever any placed print object receives focus, with that object as
    ''' sender.
    ''' </summary>
    Public Event PrintObjektFokus(ByVal sender As Control)
    ''' <summary>
    ''' These three events are raised from the pnlWorkArea handlers with Me as sender, so listeners
    ''' see the zone instead of the inner panel.
    ''' </summary>
    Public Event DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' The six menus are built in CreateContexMenus during Load. waContextMenu serves the empty
    ''' work area; each of the others is assigned to one object type, and its click handler casts
    ''' SourceControl to that type to find the object that opened the menu.
    ''' </summary>
    Friend WithEvents waContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents txContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents VaContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents pbContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents liContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents bcContextMenu As System.Windows.Forms.ContextMenu

#Region "Fields"

    ''' <summary>
    ''' ReleaseCapture followed by SendMessage with WM_NCLBUTTONDOWN and HTCAPTION tells a control
    ''' that its caption was pressed, so Windows runs its own move loop. The control then follows
    ''' the mouse without this class tracking mouse movement; each step shows up as a
    ''' LocationChanged event.
    ''' </summary>
    Private Declare Function ReleaseCapture Lib "user32.dll" () As Integer

    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCAPTION As Integer = 2


    ''' <summary>
    ''' Last mouse-down position in panel coordinates, set in pnlWorkArea_MouseDown. The create and
    ''' paste methods use it as the new object's top-left corner, so objects appear where the right
    ''' click opened the menu.
    ''' </summary>
    Private MausX As Integer
    Private MausY As Integer
    Private MausButton As System.Windows.Forms.MouseButtons
    ''' <summary>
    ''' Bewegen is true while an object is in move mode, and BewegenObjekt is that object.
    ''' AnfasserPlatzieren is true while code is repositioning handles, so AllLocationChanged
    ''' ignores the resulting LocationChanged events instead of reading them as a user resize.
    ''' </summary>
    Private Bewegen As Boolean = False
    Private AnfasserPlatzieren As Boolean = False
    Private BewegenObjekt As Windows.Forms.Control
    Private MausDown As Boolean
    Private RettAnfasserTop As Integer
    Private RettAnfasserLeft As Integer

    ''' <summary>
    ''' Holds the eight handles in Tag order 1 to 8. It stays Nothing until Load runs, which is why
    ''' AnfasserAbschalten checks it before looping.
    ''' </summary>
    Private AnfasserArray As ArrayList
    ''' <summary>
    ''' The four Relativ values are only stored and returned by their properties; nothing in this
    ''' class uses them for layout.
    ''' </summary>
    Private mRelativLeft As Single
    Private mRelativTop As Single
    Private mRelativHeight As Single
    Private mRelativWidth As Single


    Private mBackColor As Color
    Private mFrame As Boolean = False
    ''' <summary>
    ''' Backing fields for properties; the FillColor and Frame setters also push their values to
    ''' pnlWorkArea.
    ''' </summary>
    Private mFillColor As Color = Color.White
    Private mFixBreite As Boolean = False
    Private mNichtDrucken As Boolean = False

    ''' <summary>
    ''' mPicture is the background image path, where an empty string means no background.
    ''' mDruckobjekte lists every placed object in the order it was added and is exposed through
    ''' Druckobjekte.
    ''' </summary>
    Private mPicture As String = ""
    Private mDruckobjekte As New ArrayList

    ''' <summary>
    ''' Clipboard slots for copy and paste. Each copy handler fills its own slot and sets the text,
    ''' line, variable and picture slots it does not use to Nothing, so at most one of those four is
    ''' set at a time. The slot holds a reference to the live object, not a snapshot.
    ''' </summary>
    Private TextBoxSave As cTextBox
    Private LinieSave As cLinie
    Private PictureBoxSave As cPictureBox
    Private TextBoxVariableSave As cTextBoxVariable
    Private BarcodeSave As cBarcode
#End Region

#Region "Zone-Handels"


    ''' <summary>
    ''' Builds the context menus and the eight resize handles. Handles are 5x5 blue boxes that start
    ''' hidden and are children of pnlWorkArea, so their coordinates share the placed objects'
    ''' coordinate space. The Tag number of each handle is what PlatziereDieAnfasserUmDasObjekt and
    ''' AllLocationChanged switch on. Each handle starts a native drag on MouseDown and feeds the
    ''' shared resize logic through LocationChanged.
    ''' </summary>
    Private Sub DruckZone_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        CreateContexMenus()
        AnfasserArray = New ArrayList

        Dim Anfasser As cAnfasser

        ' Handle 1 sits at the top-left corner, with a diagonal cursor.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeNWSE
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 1
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 2 sits at the top-right corner.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeNESW
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 2
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 3 sits at the bottom-right corner; it is left unplaced for lines.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeNWSE
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 3
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 4 sits at the bottom-left corner; it is also left unplaced for lines.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeNESW
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 4
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 5 is centered below the object and changes only the height, from the bottom edge.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeNS
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 5
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 6 is centered above the object and changes the height from the top edge.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeNS
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 6
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 7 is centered on the left side and changes the width from the left edge.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeWE
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 7
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

        ' Handle 8 is centered on the right side and changes the width from the right edge.
        Anfasser = New cAnfasser
        With Anfasser
            .Cursor = Cursors.SizeWE
            .Width = 5
            .Height = 5
            .BackColor = Color.Blue
            .RettLeftPos = 0
            .RettTopPos = 0
            .Tag = 8
            .Visible = False
            AddHandler .MouseDown, AddressOf AnfasserMouseDown
            AddHandler .MouseUp, AddressOf allMouseUp
            AddHandler .LocationChanged, AddressOf AllLocationChanged
        End With
        AnfasserArray.Add(Anfasser)
        Me.pnlWorkArea.Controls.Add(Anfasser)

    End Sub


    ''' <summary>
    ''' The Tag string of each item is the key its click handler switches on, and Text is the
    ''' visible label. Separator items ("-") and the Abbrechen items have no Tag and no Click
    ''' handler, so choosing Abbrechen only closes the menu.
    ''' </summary>
    Private Sub CreateContexMenus()

        Dim Item As MenuItem

        'Workarea
        waContextMenu = New System.Windows.Forms.ContextMenu
        ' Every menu sends its Popup event to MyPopupEventHandler, which ends any running move
        ' mode before the menu appears.
        AddHandler waContextMenu.Popup, AddressOf MyPopupEventHandler
        Item = New MenuItem
        With Item
            .Text = "Hintergrundbild laden"
            .Tag = "hintergrundbild"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Hintergrundbild löschen"
            .Tag = "hintergrundbildlöschen"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Eigenschaften"
            .Tag = "blockeigenschaften"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        ' A Text of "-" makes a separator line in a WinForms menu.
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Neues Textobjekt erstellen"
            .Tag = "text"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Neues Variablenobjekt erstellen"
            .Tag = "variable"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Neues Bildobjekt erstellen"
            .Tag = "bild"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Neues Linienobjekt erstellen"
            .Tag = "linie"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Neues Barcodeobjekt erstellen"
            .Tag = "barcode"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        waContextMenu.MenuItems.Add(Item)
        ' Paste builds its object at the mouse-down position that opened this menu.
        Item = New MenuItem
        With Item
            .Text = "Objekt einfügen"
            .Tag = "einfügen"
            AddHandler Item.Click, AddressOf waMenuItemClick
        End With
        waContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        waContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Abbrechen"
        End With
        waContextMenu.MenuItems.Add(Item)


        'Kontectmenüs für Objekte

        txContextMenu = New System.Windows.Forms.ContextMenu
        ' Text objects get a font entry (textformat) besides properties, copy and delete.
        AddHandler txContextMenu.Popup, AddressOf MyPopupEventHandler
        Item = New MenuItem
        With Item
            .Text = "Eigenschaften"
            .Tag = "eigenschaften"
            AddHandler Item.Click, AddressOf txMenuItemClick
        End With
        txContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Textformat"
            .Tag = "textformat"
            AddHandler Item.Click, AddressOf txMenuItemClick
        End With
        txContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        txContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt kopieren"
            .Tag = "kopieren"
            AddHandler Item.Click, AddressOf txMenuItemClick
        End With
        txContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt löschen"
            .Tag = "löschen"
            AddHandler Item.Click, AddressOf txMenuItemClick
        End With
        txContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        txContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Abbrechen"
        End With
        txContextMenu.MenuItems.Add(Item)

        'Variablecontextmenu
        VaContextMenu = New System.Windows.Forms.ContextMenu
        ' The variable-object menu has the same entries as the text menu but is handled by
        ' vaMenuItemClick.
        AddHandler VaContextMenu.Popup, AddressOf MyPopupEventHandler
        Item = New MenuItem
        With Item
            .Text = "Eigenschaften"
            .Tag = "eigenschaften"
            AddHandler Item.Click, AddressOf vaMenuItemClick
        End With
        VaContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Textformat"
            .Tag = "textformat"
            AddHandler Item.Click, AddressOf vaMenuItemClick
        End With
        VaContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        VaContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt kopieren"
            .Tag = "kopieren"
            AddHandler Item.Click, AddressOf vaMenuItemClick
        End With
        VaContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt löschen"
            .Tag = "löschen"
            AddHandler Item.Click, AddressOf vaMenuItemClick
        End With
        VaContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        VaContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Abbrechen"
        End With
        VaContextMenu.MenuItems.Add(Item)

        'Linienkontextmenu
        liContextMenu = New System.Windows.Forms.ContextMenu
        ' Lines have no font entry; only properties, copy and delete.
        AddHandler liContextMenu.Popup, AddressOf MyPopupEventHandler
        Item = New MenuItem
        With Item
            .Text = "Eigenschaften"
            .Tag = "eigenschaften"
            AddHandler Item.Click, AddressOf liMenuItemClick
        End With
        liContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        liContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt kopieren"
            .Tag = "kopieren"
            AddHandler Item.Click, AddressOf liMenuItemClick
        End With
        liContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt löschen"
            .Tag = "löschen"
            AddHandler Item.Click, AddressOf liMenuItemClick
        End With
        liContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        liContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Abbrechen"
        End With
        liContextMenu.MenuItems.Add(Item)

        'piktureBoxkontextmenu
        pbContextMenu = New System.Windows.Forms.ContextMenu
        ' Picture objects add a "bild" entry that lets the user choose a new file for the object.
        AddHandler pbContextMenu.Popup, AddressOf MyPopupEventHandler
        Item = New MenuItem
        With Item
            .Text = "Eigenschaften"
            .Tag = "eigenschaften"
            AddHandler Item.Click, AddressOf pbMenuItemClick
        End With
        pbContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Bild laden"
            .Tag = "bild"
            AddHandler Item.Click, AddressOf pbMenuItemClick
        End With
        pbContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Objekt kopieren"
            .Tag = "kopieren"
            AddHandler Item.Click, AddressOf pbMenuItemClick
        End With
        pbContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt löschen"
            .Tag = "löschen"
            AddHandler Item.Click, AddressOf pbMenuItemClick
        End With
        pbContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        pbContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Abbrechen"
        End With
        pbContextMenu.MenuItems.Add(Item)


        'Barcodekontextmenu
        bcContextMenu = New System.Windows.Forms.ContextMenu
        ' The barcode menu offers only properties, copy and delete.
        AddHandler bcContextMenu.Popup, AddressOf MyPopupEventHandler
        Item = New MenuItem
        With Item
            .Text = "Eigenschaften"
            .Tag = "eigenschaften"
            AddHandler Item.Click, AddressOf bcMenuItemClick
        End With
        bcContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Objekt kopieren"
            .Tag = "kopieren"
            AddHandler Item.Click, AddressOf bcMenuItemClick
        End With
        bcContextMenu.MenuItems.Add(Item)

        Item = New MenuItem
        With Item
            .Text = "Objekt löschen"
            .Tag = "löschen"
            AddHandler Item.Click, AddressOf bcMenuItemClick
        End With
        bcContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "-"
        End With
        bcContextMenu.MenuItems.Add(Item)
        Item = New MenuItem
        With Item
            .Text = "Abbrechen"
        End With
        bcContextMenu.MenuItems.Add(Item)

    End Sub

    ''' <summary>
    ''' Dispatches work-area menu choices by the item's Tag. Every item wired to this handler
    ''' carries a Tag, so mi.Tag is not Nothing here.
    ''' </summary>
    Private Sub waMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim mi As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        Dim Stag As String = mi.Tag.ToString

        Select Case Stag
            Case ("hintergrundbild")
                Bildauswahl()

            Case ("hintergrundbildlöschen")
                ' With an empty path, BildAnzeigen sets the panel's BackgroundImage to Nothing.
                mPicture = ""
                BildAnzeigen()

            Case ("blockeigenschaften")
                ' Passes Me so the host edits the zone itself rather than one object in it.
                RaiseEvent EditProperty(Me)

            Case ("linie")
                CreateLinienObjekt()

            Case ("bild")
                CreateBildObjekt()

            Case ("variable")
                CreateVariablenObjekt()


            Case ("text")
                CreateTextObjekt()

            Case ("barcode")
                CreateBarcodeObjekt()

            ' Checks the text, line, variable and picture slots in that order and builds a copy
            ' from the first one that is set.
            Case ("einfügen")
                If Not IsNothing(TextBoxSave) Then
                    CopyCreateTextbox()

                ElseIf Not IsNothing(LinieSave) Then
                    CopyCreateLinienObjekt()

                ElseIf Not IsNothing(TextBoxVariableSave) Then
                    CopyCreateVariablenObjekt()

                ElseIf Not IsNothing(PictureBoxSave) Then
                    CopyCreateBildObjekt()

                End If

        End Select
    End Sub


    ''' <summary>
    ''' Builds a new text object at MausX/MausY that takes size, colors, alignment, Umbruch, font
    ''' and text from TextBoxSave. It is added hidden, configured, and only then shown. The
    ''' TextChanged handler is attached after Text is assigned, so filling in the copied text does
    ''' not call MyTextChanged. Focus lets the user type into the copy straight away.
    ''' </summary>
    Private Sub CopyCreateTextbox()

        Dim Ctl As New cTextBox()
        Ctl.Visible = False


        mDruckobjekte.Add(Ctl)
        Me.pnlWorkArea.Controls.Add(Ctl)

        With Ctl
            .ContextMenu = txContextMenu
            .BackColor = TextBoxSave.BackColor
            .BorderStyle = TextBoxSave.BorderStyle

            .Top = MausY
            .Left = MausX
            .Width = TextBoxSave.Width
            .Height = TextBoxSave.Height

            .Multiline = True
            .WordWrap = True
            .AutoSize = True
            .AcceptsReturn = True
            .AcceptsTab = True
            .TextAlign = TextBoxSave.TextAlign
            .Umbruch = TextBoxSave.Umbruch
            .Font = TextBoxSave.Font

            .Visible = True
            .Text = TextBoxSave.Text

            AddHandler .DoubleClick, AddressOf TextDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus

            .Focus()

        End With

        ' Reports the new object's size to the host.
        SizeAnzeigen(Ctl)

    End Sub
    ''' <summary>
    ''' Builds a line at MausX/MausY with LinieSave's width and color; the line width is set to 1
    ''' rather than taken from the source.
    ''' </summary>
    Private Sub CopyCreateLinienObjekt()

        Dim Ctl As New cLinie
        Ctl.Visible = False

        Me.pnlWorkArea.Controls.Add(Ctl)
        mDruckobjekte.Add(Ctl)

        With Ctl

            .Top = MausY
            .Left = MausX
            .Width = LinieSave.Width
            .LinienBreite = 1
            .BackColor = LinieSave.BackColor
            .ContextMenu = liContextMenu
            .Visible = True

            AddHandler .DoubleClick, AddressOf LinieDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With
    End Sub
    ''' <summary>
    ''' Builds a picture object at MausX/MausY that takes size, proportion data, look, file path and
    ''' current Image from PictureBoxSave, so the copy shows the picture without reloading the file.
    ''' </summary>
    Private Sub CopyCreateBildObjekt()

        Dim Ctl As New cPictureBox
        Ctl.Visible = False


        Me.pnlWorkArea.Controls.Add(Ctl)
        mDruckobjekte.Add(Ctl)

        With Ctl

            .Top = MausY
            .Left = MausX
            .Width = PictureBoxSave.Width
            .Height = PictureBoxSave.Height
            .Proportion = PictureBoxSave.Proportion

            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = PictureBoxSave.BackColor
            .SizeMode = PictureBoxSave.SizeMode
            .ContextMenu = pbContextMenu
            .Picture = PictureBoxSave.Picture
            .Image = PictureBoxSave.Image
            .ProportionBehalten = PictureBoxSave.ProportionBehalten
            .Visible = True

            AddHandler .DoubleClick, AddressOf BildDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With

    End Sub
    ''' <summary>
    ''' Besides position, size and look, the variable copy carries the source's data settings
    ''' (Feldname, Tabelle, DatenTyp, number and date formats, NichtDrucken), so it shows the same
    ''' field as the original.
    ''' </summary>
    Private Sub CopyCreateVariablenObjekt()

        Dim Ctl As New cTextBoxVariable
        Ctl.Visible = False

        mDruckobjekte.Add(Ctl)
        Me.pnlWorkArea.Controls.Add(Ctl)

        With Ctl
            .ContextMenu = VaContextMenu

            .BorderStyle = TextBoxVariableSave.BorderStyle
            .Top = MausY
            .Left = MausX
            .Width = TextBoxVariableSave.Width
            .Height = TextBoxVariableSave.Height
            .BackColor = TextBoxVariableSave.BackColor
            .ReadOnly = True
            .Multiline = False
            .WordWrap = False
            .AutoSize = False
            .AcceptsReturn = True
            .AcceptsTab = True
            .TextAlign = TextBoxVariableSave.TextAlign
            .Text = TextBoxVariableSave.Text
            .Umbruch = TextBoxVariableSave.Umbruch

            .Zahlenformat = TextBoxVariableSave.Zahlenformat
            .Datumsformat = TextBoxVariableSave.Datumsformat
            .DatenTyp = TextBoxVariableSave.DatenTyp
            .Feldname = TextBoxVariableSave.Feldname

            .NichtDrucken = TextBoxVariableSave.NichtDrucken
            .Tabelle = TextBoxVariableSave.Tabelle

            .Visible = True

            AddHandler .DoubleClick, AddressOf VariableDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus

            .Focus()

        End With

        SizeAnzeigen(Ctl)

    End Sub
    ''' <summary>
    ''' Ends move mode when any context menu opens, so the handles disappear and the menu action
    ''' works on an object that is no longer being moved.
    ''' </summary>
    Protected Sub MyPopupEventHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        If Bewegen Then
            BeendeBewegung()
        End If
    End Sub
    ''' <summary>
    ''' SourceControl is the control the menu was opened on. The cast holds because VaContextMenu is
    ''' only assigned to cTextBoxVariable objects. Delete removes the object from the list and
    ''' disposes it. Copy stores a reference, so edits made to the source before pasting show up in
    ''' the paste.
    ''' </summary>
    Private Sub vaMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)


        Dim mi As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        Dim Ctl As cTextBoxVariable = CType(VaContextMenu.SourceControl, cTextBoxVariable)
        Dim Stag As String = mi.Tag.ToString

        Select Case Stag
            Case ("eigenschaften") : RaiseEvent EditProperty(Ctl)
            Case ("textformat")
                ' Gives focus back to the object once the font dialog closes.
                SchriftauswahlVar(Ctl)
                Ctl.Focus()
            Case ("löschen")
                Me.Controls.Remove(Ctl)
                mDruckobjekte.Remove(Ctl)
                Ctl.Dispose()
            Case ("kopieren")
                TextBoxSave = Nothing
                LinieSave = Nothing
                TextBoxVariableSave = Ctl
                PictureBoxSave = Nothing

        End Select

    End Sub

    ''' <summary>
    ''' Handles the line menu in the same way: properties, delete, or copy into LinieSave.
    ''' </summary>
    Private Sub liMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim mi As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        Dim Ctl As cLinie = CType(liContextMenu.SourceControl, cLinie)
        Dim Stag As String = mi.Tag.ToString

        Select Case Stag
            Case ("eigenschaften") : RaiseEvent EditProperty(Ctl)
            Case ("löschen")
                Me.Controls.Remove(Ctl)
                mDruckobjekte.Remove(Ctl)
                Ctl.Dispose()
            Case ("kopieren")
                TextBoxSave = Nothing
                LinieSave = Ctl
                TextBoxVariableSave = Nothing
                PictureBoxSave = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' The "bild" entry opens a file dialog for this picture object and reloads its image.
    ''' </summary>
    Private Sub pbMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim mi As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        Dim Ctl As cPictureBox = CType(pbContextMenu.SourceControl, cPictureBox)
        Dim Stag As String = mi.Tag.ToString

        Select Case Stag
            Case ("eigenschaften") : RaiseEvent EditProperty(Ctl)
            Case ("bild") : Bildauswahl(Ctl)
            Case ("löschen")
                Me.Controls.Remove(Ctl)
                mDruckobjekte.Remove(Ctl)
                Ctl.Dispose()
            Case ("kopieren")
                TextBoxSave = Nothing
                LinieSave = Nothing
                TextBoxVariableSave = Nothing
                PictureBoxSave = Ctl


        End Select
    End Sub

    ''' <summary>
    ''' Barcode copy fills only BarcodeSave and clears the text, line, variable and picture slots.
    ''' </summary>
    Private Sub bcMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim mi As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        Dim Ctl As cBarcode = CType(bcContextMenu.SourceControl, cBarcode)
        Dim Stag As String = mi.Tag.ToString

        Select Case Stag
            Case ("eigenschaften") : RaiseEvent EditProperty(Ctl)
            Case ("löschen")
                Me.Controls.Remove(Ctl)
                mDruckobjekte.Remove(Ctl)
                Ctl.Dispose()
            Case ("kopieren")
                TextBoxSave = Nothing
                LinieSave = Nothing
                TextBoxVariableSave = Nothing
                PictureBoxSave = Nothing
                BarcodeSave = Ctl

        End Select
    End Sub


    ''' <summary>
    ''' Lets the host reload a picture object from its Picture path, including the Layouts fallback
    ''' in BildAnzeigen.
    ''' </summary>
    Public Sub BildAnzeige(ByVal btm As cPictureBox)
        BildAnzeigen(btm)
    End Sub

    ''' <summary>
    ''' Ends move mode first so BewegenObjekt does not keep pointing at a removed control. Objects
    ''' are then taken off the panel and the list is emptied; this method does not dispose them.
    ''' </summary>
    Public Sub RemoveAllPrintObjects()
        Dim Ctl As Windows.Forms.Control

        BeendeBewegung()
        For Each Ctl In mDruckobjekte
            Me.pnlWorkArea.Controls.Remove(Ctl)
        Next
        mDruckobjekte.Clear()
    End Sub

    ''' <summary>
    ''' Text-object menu: properties, font and color dialog, delete, or copy into TextBoxSave.
    ''' </summary>
    Private Sub txMenuItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim mi As System.Windows.Forms.MenuItem = CType(sender, System.Windows.Forms.MenuItem)
        Dim Ctl As cTextBox = CType(txContextMenu.SourceControl, cTextBox)
        Dim Stag As String = mi.Tag.ToString

        Select Case Stag
            Case ("eigenschaften") : RaiseEvent EditProperty(Ctl)
            Case ("textformat")
                Schriftauswahl(Ctl)
                Ctl.Focus()
            Case ("löschen")
                Me.Controls.Remove(Ctl)
                mDruckobjekte.Remove(Ctl)
                Ctl.Dispose()
            Case ("kopieren")
                TextBoxSave = Ctl
                LinieSave = Nothing
                TextBoxVariableSave = Nothing
                PictureBoxSave = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Adopts a text object the caller has already positioned and filled. It forces Beige color, a
    ''' single border and multiline editing, wires the shared handlers, and then adds the object to
    ''' the panel and the list. Unlike CreateTextObjekt, it neither focuses the object nor raises
    ''' ZoneSize.
    ''' </summary>
    Public Sub AddCtlText(ByVal btm As cTextBox)
        With btm
            .ContextMenu = txContextMenu
            .BackColor = Color.Beige
            .BorderStyle = BorderStyle.FixedSingle
            .Multiline = True
            .WordWrap = True
            .AutoSize = True
            .AcceptsReturn = True
            .AcceptsTab = True
            .Visible = True

            AddHandler .DoubleClick, AddressOf TextDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With
        Me.pnlWorkArea.Controls.Add(btm)
        mDruckobjekte.Add(btm)

    End Sub

    ''' <summary>
    ''' Adopts a caller-built variable object, keeping its color, border, size and alignment and
    ''' setting only the read-only, single-line editing flags plus menu and handlers.
    ''' </summary>
    Public Sub AddCtlVariable(ByVal btm As cTextBoxVariable)
        With btm
            .ContextMenu = VaContextMenu
            .ReadOnly = True
            .Multiline = False
            .WordWrap = False
            .AutoSize = False
            .AcceptsReturn = True
            .AcceptsTab = True
            .Visible = True

            AddHandler .DoubleClick, AddressOf VariableDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With
        Me.pnlWorkArea.Controls.Add(btm)
        mDruckobjekte.Add(btm)
    End Sub

    ''' <summary>
    ''' Adopts a caller-built line, adding only its menu, visibility and handlers; size and color
    ''' stay as the caller set them.
    ''' </summary>
    Public Sub AddCtlLinie(ByVal btm As cLinie)
        With btm
            .ContextMenu = liContextMenu
            .Visible = True

            AddHandler .DoubleClick, AddressOf LinieDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With
        Me.pnlWorkArea.Controls.Add(btm)
        mDruckobjekte.Add(btm)
    End Sub

    ''' <summary>
    ''' Unlike BildAnzeigen, this load has no Layouts fallback. A picture file that no longer exists
    ''' leaves the object without an image.
    ''' </summary>
    Public Sub AddCtlPicture(ByVal btm As cPictureBox)
        With btm
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = pbContextMenu
            .Visible = True

            AddHandler .DoubleClick, AddressOf BildDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus

        End With
        Me.pnlWorkArea.Controls.Add(btm)
        mDruckobjekte.Add(btm)

        ' Proportion is width divided by height of the file image. For example, a 200x100 image
        ' gives 2.0, so with ProportionBehalten a box 60 high is set to 120 wide.
        If btm.Picture.Length > 0 AndAlso System.IO.File.Exists(btm.Picture) Then
            Dim btmP As System.Drawing.Image
            btmP = System.Drawing.Image.FromFile(btm.Picture)
            btm.Proportion = btmP.Width / btmP.Height
            If btm.ProportionBehalten = True Then
                btm.Width = btm.Height * btm.Proportion
            End If
            If Not btm.Image Is Nothing Then
                btm.Image = Nothing
            End If
            btm.Image = btmP
        End If
    End Sub

    ''' <summary>
    ''' Renders a preview image from the settings stored on the control. The Barcode string picks
    ''' the EAN13, EAN8, Code39 or Code128 renderer. For any other string the method returns early,
    ''' so the control is neither added to pnlWorkArea nor to mDruckobjekte.
    ''' </summary>
    Public Sub AddCtlBarcode(ByVal btm As cBarcode)
        Dim Barcode As Lesnikowski.Barcode.BaseBarcode

        With btm
            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = bcContextMenu
            .Visible = True

            AddHandler .DoubleClick, AddressOf BarcodeDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus

            ' These are sample digits for the preview only. The test reads the ChecksumAdd stored
            ' on the control, which is set on the object first. When the check digit is added,
            ' EAN13 gets 12 digits and EAN8 gets 7; otherwise they get the full 13 or 8, ending in
            ' their valid check digit.
            If .Barcode = "EAN13" Then
                Barcode = New Lesnikowski.Barcode.BarcodeEAN13
                Barcode.ChecksumAdd = .ChecksumAdd
                If Barcode.ChecksumAdd = True Then
                    Barcode.Number = "123456789012"
                Else
                    Barcode.Number = "1234567890128"
                End If
            ElseIf .Barcode = "EAN8" Then
                Barcode = New Lesnikowski.Barcode.BarcodeEAN8
                Barcode.ChecksumAdd = .ChecksumAdd
                If Barcode.ChecksumAdd = True Then
                    Barcode.Number = "1234567"
                Else
                    Barcode.Number = "12345670"
                End If
            ' Code39 and Code128 use a fixed 13-digit sample; their check-digit flag is applied
            ' further down with the other stored settings.
            ElseIf .Barcode = "Code39" Then
                Barcode = New Lesnikowski.Barcode.Barcode39
                Barcode.Number = "1234567890123"
            ElseIf .Barcode = "Code128" Then
                Barcode = New Lesnikowski.Barcode.Barcode128
                Barcode.Number = "1234567890123"
            Else
                Exit Sub
            End If

            Barcode.ChecksumAdd = True
            ' Copies the control's narrow bar width, check-digit flags and height onto the
            ' renderer.
            Barcode.NarrowBarWidth = .NarrowBarWidth
            Barcode.ChecksumAdd = .ChecksumAdd
            Barcode.ChecksumVisible = .ChecksumVisible
            Barcode.Height = .Height
            ' Rotation is stored in degrees; only 90, 180 and 270 map to a rotated barcode, and
            ' every other value, 0 included, gives no rotation.
            If .Rotation = 90 Then
                Barcode.Rotation = Lesnikowski.Barcode.RotationType.Rotate90
            ElseIf .Rotation = 180 Then
                Barcode.Rotation = Lesnikowski.Barcode.RotationType.Rotate180
            ElseIf .Rotation = 270 Then
                Barcode.Rotation = Lesnikowski.Barcode.RotationType.Rotate270
            Else
                Barcode.Rotation = Lesnikowski.Barcode.RotationType.NoRotation
            End If
            ' Render produces the image that the stretched picture box shows.
            btm.Image = Barcode.Render


        End With
        Me.pnlWorkArea.Controls.Add(btm)
        mDruckobjekte.Add(btm)


    End Sub

    ''' <summary>
    ''' Creates a default black line at the mouse-down position, 50 wide with line width 1. If the
    ''' start lies within 100 pixels of the right edge, the width becomes whatever space is left.
    ''' For example, with a 400-wide panel and MausX 380 the test 480 &gt; 400 holds, so the width
    ''' becomes 20.
    ''' </summary>
    Private Sub CreateLinienObjekt()

        Dim Ctl As New cLinie
        Ctl.Visible = False

        Me.pnlWorkArea.Controls.Add(Ctl)
        mDruckobjekte.Add(Ctl)

        With Ctl

            .Top = MausY
            .Left = MausX
            .Width = 50
            If MausX + 100 > Me.pnlWorkArea.Width Then
                .Width = Me.pnlWorkArea.Width - MausX
            End If
            .LinienBreite = 1

            .BackColor = Color.Black
            .ContextMenu = liContextMenu
            .Visible = True

            AddHandler .DoubleClick, AddressOf LinieDblKlick

            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With
    End Sub

    ''' <summary>
    ''' Creates an empty 50x50 picture object at the mouse-down position. The height is cut at the
    ''' panel's bottom edge, the width follows the same right-edge rule as lines, and both are kept
    ''' at 10 or more. For example, with a 300-high panel and MausY 295, the height is first cut to
    ''' 5 and then raised to 10.
    ''' </summary>
    Private Sub CreateBildObjekt()

        Dim Ctl As New cPictureBox
        Ctl.Visible = False

        Me.pnlWorkArea.Controls.Add(Ctl)
        mDruckobjekte.Add(Ctl)

        With Ctl

            .Top = MausY
            .Left = MausX
            .Width = 50
            .Height = 50
            If .Top + .Height > Me.pnlWorkArea.Height Then
                .Height = Me.pnlWorkArea.Height - .Top
            End If
            If MausX + 100 > Me.pnlWorkArea.Width Then
                .Width = Me.pnlWorkArea.Width - MausX
            End If

            If .Height < 10 Then .Height = 10
            If .Width < 10 Then .Width = 10


            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = pbContextMenu
            .Visible = True

            AddHandler .DoubleClick, AddressOf BildDblKlick

            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus


        End With

    End Sub

    ''' <summary>
    ''' Creates a 100x72 barcode object, clipped and kept at 10 or more like picture objects. It
    ''' renders an EAN13 sample. The type, rotation, check-digit flags and bar width are also stored
    ''' on the control, in the same properties AddCtlBarcode reads.
    ''' </summary>
    Private Sub CreateBarcodeObjekt()

        Dim Ctl As New cBarcode
        Dim Barcode As New Lesnikowski.Barcode.BarcodeEAN13
        Ctl.Visible = False


        Me.pnlWorkArea.Controls.Add(Ctl)
        mDruckobjekte.Add(Ctl)

        With Ctl

            .Top = MausY
            .Left = MausX
            .Width = 100
            .Height = 72

            If .Top + .Height > Me.pnlWorkArea.Height Then
                .Height = Me.pnlWorkArea.Height - .Top
            End If
            If MausX + 100 > Me.pnlWorkArea.Width Then
                .Width = Me.pnlWorkArea.Width - MausX
            End If

            If .Height < 10 Then .Height = 10
            If .Width < 10 Then .Width = 10


            .BorderStyle = BorderStyle.FixedSingle
            .BackColor = Color.White
            .SizeMode = PictureBoxSizeMode.StretchImage
            .ContextMenu = bcContextMenu

            .Visible = True

            Barcode.Number = "123456789012"
            Barcode.ChecksumAdd = True
            Barcode.Height = .Height
            Barcode.NarrowBarWidth = 2
            .NarrowBarWidth = Barcode.NarrowBarWidth
            .Barcode = "EAN13"
            .Rotation = 0
            .ChecksumAdd = True
            .ChecksumVisible = True
            Ctl.Image = Barcode.Render

            AddHandler .DoubleClick, AddressOf BarcodeDblKlick
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus
        End With


    End Sub

    ''' <summary>
    ''' Creates a read-only, single-line variable object 100 wide in yellow-green. The width follows
    ''' the right-edge rule, and the height is fixed at 18 after the clipping steps. It gets focus
    ''' and reports its size.
    ''' </summary>
    Private Sub CreateVariablenObjekt()

        Dim Ctl As New cTextBoxVariable
        Ctl.Visible = False

        mDruckobjekte.Add(Ctl)
        Me.pnlWorkArea.Controls.Add(Ctl)

        With Ctl
            .ContextMenu = VaContextMenu


            .BorderStyle = BorderStyle.FixedSingle
            .Top = MausY
            .Left = MausX
            .Width = 100
            If .Top + .Height > Me.pnlWorkArea.Height Then
                .Height = Me.pnlWorkArea.Height - .Top
            End If
            If MausX + 100 > Me.pnlWorkArea.Width Then
                .Width = Me.pnlWorkArea.Width - MausX
            End If

            If .Height < 10 Then .Height = 18
            If .Width < 10 Then .Width = 10

            .Height = 18
            .BackColor = Color.YellowGreen
            .ReadOnly = True
            .Multiline = False
            .WordWrap = False
            .AutoSize = False
            .AcceptsReturn = True
            .AcceptsTab = True
            .TextAlign = HorizontalAlignment.Left

            .Visible = True

            AddHandler .DoubleClick, AddressOf VariableDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus

            .Focus()


        End With
        SizeAnzeigen(Ctl)


    End Sub


    ''' <summary>
    ''' Creates an empty Beige text object at the mouse-down position with multiline editing, 100
    ''' wide and 18 high. Its width follows the right-edge rule. It receives focus so the user can
    ''' type at once.
    ''' </summary>
    Private Sub CreateTextObjekt()


        Dim Ctl As New cTextBox
        Ctl.Visible = False


        mDruckobjekte.Add(Ctl)

        Me.pnlWorkArea.Controls.Add(Ctl)

        With Ctl
            .ContextMenu = txContextMenu
            .BackColor = Color.Beige
            .BorderStyle = BorderStyle.FixedSingle

            .Top = MausY
            .Left = MausX
            .Width = 100
            If .Top + .Height > Me.pnlWorkArea.Height Then
                .Height = Me.pnlWorkArea.Height - .Top
            End If
            If MausX + 100 > Me.pnlWorkArea.Width Then
                .Width = Me.pnlWorkArea.Width - MausX
            End If

            If .Height < 10 Then .Height = 18
            If .Width < 10 Then .Width = 10

            .Height = 18
            .Multiline = True
            .WordWrap = True
            .AutoSize = True
            .AcceptsReturn = True
            .AcceptsTab = True
            .TextAlign = HorizontalAlignment.Left

            .Visible = True

            AddHandler .DoubleClick, AddressOf TextDblKlick
            AddHandler .TextChanged, AddressOf MyTextChanged
            AddHandler .LocationChanged, AddressOf AllLocationChanged
            AddHandler .MouseHover, AddressOf AllMouseHover
            AddHandler .KeyDown, AddressOf AllKeyDown
            AddHandler .GotFocus, AddressOf AllGotFocus

            .Focus()
        End With

        SizeAnzeigen(Ctl)

    End Sub

    ''' <summary>
    ''' Records the position for every mouse button, so a left click also moves where the next
    ''' created or pasted object will go. A right click attaches the work-area menu to the panel.
    ''' The event is then passed on to the host with Me as sender.
    ''' </summary>
    Private Sub pnlWorkArea_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlWorkArea.MouseDown


        MausX = e.X
        MausY = e.Y
        MausButton = e.Button
        If MausButton = Windows.Forms.MouseButtons.Right Then
            pnlWorkArea.ContextMenu = waContextMenu
        End If

        RaiseEvent MouseDown(Me, e)
    End Sub

    ''' <summary>
    ''' A double-click starts move mode for this line only if no object is currently being moved.
    ''' Move mode ends through a panel click, a menu popup, a text change or BewegenStop.
    ''' </summary>
    Private Sub LinieDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Bewegen = True Then Exit Sub
        Dim Ctl As cLinie
        Ctl = CType(sender, cLinie)


        StarteBewegen(Ctl)

    End Sub
    ''' <summary>
    ''' Picture objects enter move mode the same way, and only when no move is running.
    ''' </summary>
    Private Sub BildDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Bewegen = True Then Exit Sub
        Dim Ctl As cPictureBox
        Ctl = CType(sender, cPictureBox)


        StarteBewegen(Ctl)

    End Sub
    ''' <summary>
    ''' Barcode objects enter move mode the same way.
    ''' </summary>
    Private Sub BarcodeDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Bewegen = True Then Exit Sub
        Dim Ctl As cBarcode
        Ctl = CType(sender, cBarcode)

        StarteBewegen(Ctl)
    End Sub

    ''' <summary>
    ''' Starts move mode if none is running. In either case it clears the selection that the
    ''' double-click creates in the text box, so the text is not left highlighted.
    ''' </summary>
    Private Sub TextDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Ctl As cTextBox
        Ctl = CType(sender, cTextBox)

        If Bewegen = False Then
            StarteBewegen(Ctl)

        End If
        Ctl.SelectionLength = 0

    End Sub

    ''' <summary>
    ''' Variable objects enter move mode on double-click when no move is running.
    ''' </summary>
    Private Sub VariableDblKlick(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Ctl As cTextBoxVariable
        Ctl = CType(sender, cTextBoxVariable)
        If Bewegen = False Then
            StarteBewegen(Ctl)
        End If

    End Sub

    ''' <summary>
    ''' Typing into a text or variable object ends move mode, which hides the handles while the
    ''' content is edited.
    ''' </summary>
    Private Sub MyTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Bewegen = True Then
            BeendeBewegung()
        End If
    End Sub


    ''' <summary>
    ''' Opens the font dialog preset with the object's current font and color; only OK applies the
    ''' choice to the text object.
    ''' </summary>
    Private Sub Schriftauswahl(ByVal btm As cTextBox)
        With Me.FontDialog1
            .Color = btm.ForeColor
            .Font = btm.Font
            .ShowApply = True
            .ShowColor = True
            If .ShowDialog() = DialogResult.OK Then
                btm.Font = .Font
                btm.ForeColor = .Color
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same font and color dialog, for variable objects.
    ''' </summary>
    Private Sub SchriftauswahlVar(ByVal btm As cTextBoxVariable)
        With Me.FontDialog1
            .Color = btm.ForeColor
            .Font = btm.Font
            .ShowApply = True
            .ShowColor = True
            If .ShowDialog() = DialogResult.OK Then
                btm.Font = .Font
                btm.ForeColor = .Color
            End If
        End With
    End Sub


    ''' <summary>
    ''' On OK, stores the chosen file path in the picture object. BildAnzeigen runs either way, so
    ''' after Cancel the object is redrawn from its existing path.
    ''' </summary>
    Private Sub Bildauswahl(ByVal Pic As cPictureBox)
        Dim sFileName As String = ""
        Dim sNewFilter As String = "Bilddateien (*.PNG;*.BMP;*.JPG;*.GIF;*.ICO)|*.PNG;*.BMP;*.JPG;*.GIF;*.ICO" _
                                    & "|Alle Dateien(*.*)|*.*"

        Me.OpenFileDialog1.Filter = sNewFilter
        Me.OpenFileDialog1.RestoreDirectory = True
        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sFileName = Me.OpenFileDialog1.FileName
            Pic.Picture = sFileName
        End If
        BildAnzeigen(Pic)

    End Sub

    ''' <summary>
    ''' Same file choice for the zone background: on OK the path goes to mPicture, and the
    ''' background is redrawn either way.
    ''' </summary>
    Private Sub Bildauswahl()
        Dim sFileName As String = ""
        Dim sNewFilter As String = "Bilddateien (*.PNG;*.BMP;*.JPG;*.GIF;*.ICO)|*.PNG;*.BMP;*.JPG;*.GIF;*.ICO" _
                                    & "| Alle Dateien (*.*)|*.*"

        Me.OpenFileDialog1.Filter = sNewFilter
        Me.OpenFileDialog1.RestoreDirectory = True
        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sFileName = Me.OpenFileDialog1.FileName
            mPicture = sFileName
        End If
        BildAnzeigen()

    End Sub

    ''' <summary>
    ''' Loads a picture object's file. If the stored path does not exist, the part from the last
    ''' backslash on is looked up in a Layouts folder under the application's start directory. For
    ''' example, X:\Bilder\logo.png becomes &lt;StartupPath&gt;\Layouts\logo.png. If that file is
    ''' missing too, no image is loaded.
    ''' </summary>
    Private Sub BildAnzeigen(ByVal Pic As cPictureBox)
        Try

            Dim dFile As String

            If Pic.Picture = "" Then
                dFile = ""
            Else
                dFile = Pic.Picture
            End If

            If dFile.Length > 0 AndAlso Not System.IO.File.Exists(dFile) Then
                ' Stimmt der Pfad nicht?
                Dim i As Integer = dFile.LastIndexOf("\")
                ' With no backslash after the first character, the missing path is kept unchanged.
                ' FromFile then throws, and the catch clears Picture.
                If i > 0 Then
                    ' Nein, Bild im "Layouts"-Unterverzeichnis vermuten
                    Dim sTemp As String = System.Windows.Forms.Application.StartupPath
                    If Not sTemp.EndsWith("\") Then sTemp &= "\"
                    Dim sFileName As String = dFile.Substring(i)
                    dFile = sTemp & "Layouts" & sFileName
                    If Not System.IO.File.Exists(dFile) Then
                        ' Funktioniert auch nicht, kein Bild
                        dFile = ""
                    End If
                End If
            End If

            If dFile.Length > 0 Then
                ' Backslashes are turned into the platform's directory separator before loading.
                Dim btmP As System.Drawing.Image = System.Drawing.Image.FromFile(dFile.Replace("\"c, IO.Path.DirectorySeparatorChar))
                ' Updates the aspect ratio from the loaded file; with ProportionBehalten the width
                ' follows the current height, e.g. a 40-high box with ratio 1.5 becomes 60 wide.
                Pic.Proportion = btmP.Width / btmP.Height
                If Pic.ProportionBehalten = True Then
                    Pic.Width = Pic.Height * Pic.Proportion
                End If
                If Not Pic.Image Is Nothing Then
                    Pic.Image = Nothing
                End If
                Pic.Image = btmP
            End If

        Catch ex As Exception
            ' Das verwendete Bild ist möglicherweise keine gültiges Image-File
            Pic.Picture = ""
            ' Any load failure clears the object's path, so it is not retried, and tells the user.
            MessageBox.Show("Fehler bei Bildladen", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Offizielle Methode zum Anzeigen des Hintergrundbildes
    Public Sub BildAnzeigen()
        ' A call that arrives while another is still running, for example from cZone_Resize,
        ' returns at once. Every exception is caught inside, so Busy is reset at the end.
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True
        Dim filename As String
        If mPicture = "" Then
            filename = ""
        Else
            filename = mPicture
        End If
        Try


            ' Uses the same Layouts-folder fallback for a missing background path as the
            ' picture-object loader.
            If filename.Length > 0 AndAlso Not System.IO.File.Exists(filename) Then
                ' Stimmt der Pfad nicht?
                Dim i As Integer = filename.LastIndexOf("\")
                If i > 0 Then
                    ' Nein, Bild im "Layouts"-Unterverzeichnis vermuten
                    Dim sTemp As String = System.Windows.Forms.Application.StartupPath
                    If Not sTemp.EndsWith("\") Then sTemp &= "\"
                    Dim sFileName As String = filename.Substring(i)
                    filename = sTemp & "Layouts" & sFileName
                    If Not System.IO.File.Exists(filename) Then
                        ' Funktioniert auch nicht, kein Bild
                        filename = ""
                    End If
                End If
            End If

            If filename.Length > 0 Then
                Me.pnlWorkArea.SuspendLayout()
                ' Draws the image into a bitmap the size of the panel, stretching it to fill the
                ' zone. For example, an 800x600 file in a 400x200 panel is drawn at 400x200. The
                ' bitmap matches only the current size, which is why cZone_Resize calls this
                ' method again.
                Dim bm As New System.Drawing.Bitmap(Me.pnlWorkArea.Width, Me.pnlWorkArea.Height)
                Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
                g.DrawImage(System.Drawing.Image.FromFile(filename.Replace("\"c, IO.Path.DirectorySeparatorChar)), 0, 0, Me.pnlWorkArea.Width, Me.pnlWorkArea.Height)
                If Not Me.pnlWorkArea.BackgroundImage Is Nothing Then
                    Me.pnlWorkArea.BackgroundImage = Nothing
                End If
                ' Ohne das zusätzliche Setzen auf Nothing klappt es nicht mehr
                ' mit der Transparenz auf der Seite "Druckbereiche"!?
                Me.pnlWorkArea.BackgroundImage = bm
                Me.pnlWorkArea.ResumeLayout()
            Else
                Me.pnlWorkArea.BackgroundImage = Nothing
            End If

        Catch ex As Exception
            ' Das verwendete Bild ist möglicherweise keine gültiges Image-File
            mPicture = ""
            ' A load error clears mPicture, so the broken path is not retried on the next resize.
            MessageBox.Show("Fehler beim laden eines Bildes", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Busy = False
    End Sub

#End Region


#Region "Bewegen"

    ''' <summary>
    ''' Puts an object into move mode. Removing CMouseDown before adding it keeps a single
    ''' subscription even when the same object enters move mode repeatedly. The handler stays
    ''' attached after move mode ends, where its Bewegen test makes it do nothing.
    ''' </summary>
    Private Sub StarteBewegen(ByVal btm As Windows.Forms.Control)
        BewegenObjekt = btm

        RemoveHandler BewegenObjekt.MouseDown, AddressOf CMouseDown
        AddHandler BewegenObjekt.MouseDown, AddressOf CMouseDown
        PlatziereDieAnfasserUmDasObjekt()
        btm.Cursor = Cursors.SizeAll
        Bewegen = True
    End Sub

    ''' <summary>
    ''' Leaves move mode: resets the cursor, releases BewegenObjekt and hides the handles. It also
    ''' works when nothing is being moved.
    ''' </summary>
    Private Sub BeendeBewegung()
        Bewegen = False
        If BewegenObjekt IsNot Nothing Then
            BewegenObjekt.Cursor = Cursors.Default
            BewegenObjekt = Nothing
        End If

        AnfasserAbschalten()
    End Sub

#End Region

#Region "Anfasser"

    ''' <summary>
    ''' Places the handles just outside the object, with corner and side handles offset by their own
    ''' size. For example, an object at Left 100, Top 50, 80x20 with 5-pixel handles puts handle 1
    ''' at (95,45) and handle 2 at (180,45). Handle 5 goes to Top 70, Left 100 + CInt(37.5) = 138.
    ''' For lines, handles 3 and 4 are skipped.
    ''' </summary>
    Private Sub PlatziereDieAnfasserUmDasObjekt()

        ' Set for the whole placement so the handles' own LocationChanged events are ignored.
        AnfasserPlatzieren = True
        Dim Ctlanfasser As cAnfasser
        Dim BewegenObjektRahmen As Control
        Dim mitRahmen As Boolean = True
        If TypeOf BewegenObjekt Is cLinie Then
            mitRahmen = False
        End If


        BewegenObjektRahmen = BewegenObjekt
        Dim GefaßterAnfasser As Integer = 0
        For Each Ctlanfasser In AnfasserArray
            GefaßterAnfasser = Ctlanfasser.Tag

            Select Case GefaßterAnfasser
                Case (1)
                    Ctlanfasser.Top = BewegenObjektRahmen.Top - Ctlanfasser.Height
                    Ctlanfasser.Left = BewegenObjektRahmen.Left - Ctlanfasser.Width
                    Ctlanfasser.Visible = True
                Case (2)
                    Ctlanfasser.Top = BewegenObjektRahmen.Top - Ctlanfasser.Height
                    Ctlanfasser.Left = BewegenObjektRahmen.Left + BewegenObjektRahmen.Width
                    Ctlanfasser.Visible = True
                Case (3)
                    If mitRahmen = True Then
                        Ctlanfasser.Top = BewegenObjektRahmen.Top + BewegenObjektRahmen.Height
                        Ctlanfasser.Left = BewegenObjektRahmen.Left + BewegenObjektRahmen.Width
                        Ctlanfasser.Visible = True
                    End If

                Case (4)
                    If mitRahmen = True Then
                        Ctlanfasser.Top = BewegenObjektRahmen.Top + BewegenObjektRahmen.Height
                        Ctlanfasser.Left = BewegenObjektRahmen.Left - Ctlanfasser.Width
                        Ctlanfasser.Visible = True
                    End If

                Case (5)
                    Ctlanfasser.Top = BewegenObjektRahmen.Top + BewegenObjektRahmen.Height
                    Ctlanfasser.Left = BewegenObjektRahmen.Left + CInt(BewegenObjektRahmen.Width / 2 - Ctlanfasser.Width / 2)
                    Ctlanfasser.Visible = True
                Case (6)
                    Ctlanfasser.Top = BewegenObjektRahmen.Top - Ctlanfasser.Height
                    Ctlanfasser.Left = BewegenObjektRahmen.Left + CInt(BewegenObjektRahmen.Width / 2 - Ctlanfasser.Width / 2)
                    Ctlanfasser.Visible = True
                Case (7)
                    Ctlanfasser.Top = BewegenObjektRahmen.Top + CInt(BewegenObjektRahmen.Height / 2 - Ctlanfasser.Height / 2)
                    Ctlanfasser.Left = BewegenObjektRahmen.Left - Ctlanfasser.Width
                    Ctlanfasser.Visible = True
                Case (8)
                    Ctlanfasser.Top = BewegenObjektRahmen.Top + CInt(BewegenObjektRahmen.Height / 2 - Ctlanfasser.Height / 2)
                    Ctlanfasser.Left = BewegenObjektRahmen.Left + BewegenObjektRahmen.Width
                    Ctlanfasser.Visible = True
            End Select

            ' Records where each handle was placed; AllLocationChanged subtracts a dragged
            ' handle's new position from these values to get the size change.
            Ctlanfasser.RettTopPos = Ctlanfasser.Top
            Ctlanfasser.RettLeftPos = Ctlanfasser.Left

        Next
        AnfasserPlatzieren = False
    End Sub

    ''' <summary>
    ''' Hides all handles; it does nothing before Load has created them.
    ''' </summary>
    Private Sub AnfasserAbschalten()
        If IsNothing(AnfasserArray) = False Then
            Dim Ctlanfasser As cAnfasser
            For Each Ctlanfasser In AnfasserArray
                Ctlanfasser.Visible = False
            Next
        End If
    End Sub

    Private Sub allMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        MausDown = False
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Lets the user drag the object itself while in move mode. The handles are hidden during the
    ''' drag, and the object's LocationChanged events reach AllLocationChanged. SendMessage is
    ''' synchronous, so the handles are placed around the new position once the native move returns.
    ''' </summary>
    Private Sub CMouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)


        If Not BewegenObjekt Is Nothing And Bewegen = True Then


            AnfasserAbschalten()
            ReleaseCapture()
            SendMessage(BewegenObjekt.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, Nothing)
            PlatziereDieAnfasserUmDasObjekt()
        End If
    End Sub

    ''' <summary>
    ''' Starts a native drag of the grabbed handle while in move mode. Each position change of the
    ''' handle reaches AllLocationChanged, which resizes the object.
    ''' </summary>
    Private Sub AnfasserMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If Not BewegenObjekt Is Nothing And Bewegen = True Then
            MausDown = True
            Dim Anfasser As cAnfasser = CType(sender, cAnfasser)

            ReleaseCapture()
            SendMessage(Anfasser.Handle.ToInt32, WM_NCLBUTTONDOWN, HTCAPTION, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Clicking the empty work area ends move mode.
    ''' </summary>
    Private Sub pnlWorkArea_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.Click
        BeendeBewegung()
    End Sub

    ''' <summary>
    ''' Turns handle movement into size and position changes of the moved object. Setting the
    ''' object's Top or Left raises its own LocationChanged and brings control back here, which the
    ''' static Busy flag blocks. The object is hidden while its bounds change and shown again at the
    ''' end.
    ''' </summary>
    Private Sub AllLocationChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If AnfasserPlatzieren = True Then Exit Sub
        Static Busy As Boolean
        If Busy Then Exit Sub
        Busy = True

        Me.SuspendLayout()

        If Not BewegenObjekt Is Nothing And Bewegen = True Then
            Dim GefaßterAnfasser As Integer
            Dim Anfasser As cAnfasser

            BewegenObjekt.Visible = False

            GefaßterAnfasser = 0
            If TypeOf (sender) Is cAnfasser Then
                Anfasser = CType(sender, cAnfasser)

                ' Each case uses the handle's shift from its recorded spot. For example, handle 1
                ' recorded at (95,45) and dragged to (85,40) adds 10 to the width and 5 to the
                ' height. It then sets Top 45 and Left 90, so the bottom-right corner stays fixed.
                Select Case CInt(Anfasser.Tag)
                    Case (1)
                        BewegenObjekt.Width += Anfasser.RettLeftPos - Anfasser.Left
                        BewegenObjekt.Height += Anfasser.RettTopPos - Anfasser.Top
                        BewegenObjekt.Top = Anfasser.Top + Anfasser.Height
                        BewegenObjekt.Left = Anfasser.Left + Anfasser.Width

                    Case (2)
                        BewegenObjekt.Width -= Anfasser.RettLeftPos - Anfasser.Left
                        BewegenObjekt.Height += Anfasser.RettTopPos - Anfasser.Top
                        BewegenObjekt.Top = Anfasser.Top + Anfasser.Height
                        ' When the right-side handle is dragged past the object's left edge, the
                        ' width collapses to 0 and Left moves to the handle's position minus its
                        ' width.
                        If Anfasser.Left + Anfasser.Width < BewegenObjekt.Left Then
                            BewegenObjekt.Width = 0
                            BewegenObjekt.Left = Anfasser.Left - Anfasser.Width
                        End If


                    ' The bottom-right handle changes only width and height; the top-left corner
                    ' stays where it is.
                    Case (3)
                        BewegenObjekt.Width -= Anfasser.RettLeftPos - Anfasser.Left
                        BewegenObjekt.Height -= Anfasser.RettTopPos - Anfasser.Top

                    Case (4)
                        BewegenObjekt.Width += Anfasser.RettLeftPos - Anfasser.Left
                        BewegenObjekt.Height -= Anfasser.RettTopPos - Anfasser.Top
                        ' When the bottom handle is dragged above the top edge, the height
                        ' collapses and the object moves up to the handle.
                        If Anfasser.Top + Anfasser.Height < BewegenObjekt.Top Then
                            BewegenObjekt.Height = 0
                            BewegenObjekt.Top = Anfasser.Top - Anfasser.Height
                        End If

                        BewegenObjekt.Left = Anfasser.Left + Anfasser.Width

                    Case (5)
                        BewegenObjekt.Height -= Anfasser.RettTopPos - Anfasser.Top

                    Case (6)
                        BewegenObjekt.Height += Anfasser.RettTopPos - Anfasser.Top
                        BewegenObjekt.Top = Anfasser.Top + Anfasser.Height

                    Case (7)
                        BewegenObjekt.Width += Anfasser.RettLeftPos - Anfasser.Left
                        BewegenObjekt.Left = Anfasser.Left + Anfasser.Width
                    Case (8)
                        BewegenObjekt.Width -= Anfasser.RettLeftPos - Anfasser.Left
                        If Anfasser.Left + Anfasser.Width < BewegenObjekt.Left Then
                            BewegenObjekt.Width = 0
                            BewegenObjekt.Left = Anfasser.Left - Anfasser.Width
                        End If
                End Select
                ' A zero size becomes 4 pixels so the object keeps a visible size.
                If BewegenObjekt.Height = 0 Then BewegenObjekt.Height = 4
                If BewegenObjekt.Width = 0 Then BewegenObjekt.Width = 4

                GefaßterAnfasser = Anfasser.Tag

            Else
                GefaßterAnfasser = 0
            End If

            ' A line's height is always set back to its LinienBreite, so dragging handles
            ' vertically does not change its thickness.
            If TypeOf BewegenObjekt Is cLinie Then
                BewegenObjekt.Height = CType(BewegenObjekt, cLinie).LinienBreite
            ElseIf (TypeOf BewegenObjekt Is cPictureBox) Then
                Dim PictureBox As cPictureBox = CType(BewegenObjekt, cPictureBox)
                ' A picture object with a file and ProportionBehalten keeps its aspect ratio by
                ' recomputing the width from the height, e.g. height 40 with ratio 1.5 gives width
                ' 60.
                If PictureBox.Picture.Trim().Length > 0 AndAlso PictureBox.Picture.ToString.Length > 0 AndAlso PictureBox.ProportionBehalten = True Then
                    PictureBox.Width = PictureBox.Height * PictureBox.Proportion
                End If
            End If

            BewegenObjekt.Visible = True
            ' Handles are placed again only after a handle drag; after an object drag, CMouseDown
            ' places them.
            If GefaßterAnfasser > 0 Then
                PlatziereDieAnfasserUmDasObjekt()
            End If
            SizeAnzeigen(BewegenObjekt)

        End If
        Me.ResumeLayout()
        Busy = False
    End Sub

    ''' <summary>
    ''' Hovering over any object reports its size and position to the host.
    ''' </summary>
    Private Sub AllMouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Ctl As Windows.Forms.Control

        Ctl = CType(sender, Windows.Forms.Control)
        Me.SizeAnzeigen(Ctl)
    End Sub
    Private Sub SizeAnzeigen(ByVal ctl As Windows.Forms.Control)
        RaiseEvent ZoneSize(ctl)
    End Sub

    Private Sub pnlWorkArea_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.DoubleClick
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Private Sub pnlWorkArea_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlWorkArea.MouseHover
        RaiseEvent MouseHover(Me, e)
    End Sub

    ''' <summary>
    ''' The background bitmap matches the panel size, so every resize redraws it.
    ''' </summary>
    Private Sub cZone_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        BildAnzeigen()
    End Sub

    ''' <summary>
    ''' Lets the host end move mode, for example before saving or switching zones.
    ''' </summary>
    Public Sub BewegenStop()
        If Bewegen = True Then BeendeBewegung()
    End Sub

    ''' <summary>
    ''' Forwards focus on any print object to the host.
    ''' </summary>
    Private Sub AllGotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Ctl As Windows.Forms.Control

        Ctl = CType(sender, Windows.Forms.Control)

        RaiseEvent PrintObjektFokus(Ctl)


    End Sub

    ''' <summary>
    ''' Arrow keys change the moved object one pixel at a time. Without modifiers they move it.
    ''' Ctrl+Shift pushes the edge in the arrow's direction outward, and Ctrl alone pulls an edge
    ''' inward, e.g. Ctrl+Right moves the left edge right. AnfasserPlatzieren suppresses
    ''' AllLocationChanged during these changes. Afterwards the handles are replaced and the size is
    ''' reported.
    ''' </summary>
    Private Sub AllKeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If BewegenObjekt IsNot Nothing Then


            AnfasserPlatzieren = True

            If e.Control = True And e.Shift = True Then
                Select Case e.KeyCode
                    Case (Keys.Right) : BewegenObjekt.Width += 1
                    Case (Keys.Left) : BewegenObjekt.Left -= 1 : BewegenObjekt.Width += 1
                    Case (Keys.Up) : BewegenObjekt.Top -= 1 : BewegenObjekt.Height += 1
                    Case (Keys.Down) : BewegenObjekt.Height += 1
                End Select
            ElseIf e.Control = True And e.Shift = False Then
                Select Case e.KeyCode
                    Case (Keys.Left) : BewegenObjekt.Width -= 1
                    Case (Keys.Right) : BewegenObjekt.Left += 1 : BewegenObjekt.Width -= 1
                    Case (Keys.Down) : BewegenObjekt.Top += 1 : BewegenObjekt.Height -= 1
                    Case (Keys.Up) : BewegenObjekt.Height -= 1
                End Select
            Else

                Select Case e.KeyCode
                    Case (Keys.Left) : BewegenObjekt.Left -= 1
                    Case (Keys.Right) : BewegenObjekt.Left += 1
                    Case (Keys.Down) : BewegenObjekt.Top += 1
                    Case (Keys.Up) : BewegenObjekt.Top -= 1
                End Select

            End If
            AnfasserPlatzieren = False
            PlatziereDieAnfasserUmDasObjekt()
            SizeAnzeigen(BewegenObjekt)


        End If


    End Sub


#End Region


#Region "Properties"
    ''' <summary>
    ''' Only stored and returned here; nothing in this class reads it.
    ''' </summary>
    Public Property NichtDrucken() As Boolean
        Set(ByVal Value As Boolean)
            mNichtDrucken = Value
        End Set
        Get
            Return mNichtDrucken
        End Get
    End Property
    ''' <summary>
    ''' Setting the path loads and shows the background at once. If loading fails, the stored path
    ''' is cleared to "".
    ''' </summary>
    Public Property Picture() As String
        Set(ByVal Value As String)
            mPicture = Value
            BildAnzeigen()
        End Set
        Get
            Return mPicture
        End Get
    End Property

    ''' <summary>
    ''' Returns the live list itself, so changes made by the caller affect the zone's own object
    ''' list.
    ''' </summary>
    Public ReadOnly Property Druckobjekte() As ArrayList
        Get
            Return mDruckobjekte
        End Get
    End Property

    ''' <summary>
    ''' Only stored and returned here.
    ''' </summary>
    Public Property FixBreite() As Boolean
        Set(ByVal Value As Boolean)
            mFixBreite = Value
        End Set

        Get
            Return mFixBreite
        End Get
    End Property
    ''' <summary>
    ''' Shows or hides a single-line border around the work area.
    ''' </summary>
    Public Property Frame() As Boolean
        Set(ByVal Value As Boolean)
            mFrame = Value
            If mFrame = True Then
                Me.pnlWorkArea.BorderStyle = BorderStyle.FixedSingle
            Else
                Me.pnlWorkArea.BorderStyle = BorderStyle.None
            End If
        End Set
        Get
            Frame = mFrame
        End Get
    End Property

    ''' <summary>
    ''' Stores the color and applies it at once as the work area's background color.
    ''' </summary>
    Public Property FillColor() As Color
        Set(ByVal Value As Color)
            mFillColor = Value
            Me.pnlWorkArea.BackColor = mFillColor
        End Set
        Get
            FillColor = mFillColor
        End Get

    End Property

    ''' <summary>
    ''' The Relativ properties store values for the host; nothing in this class lays out the zone
    ''' from them.
    ''' </summary>
    Public Property RelativLeft() As Single
        Set(ByVal Value As Single)
            mRelativLeft = Value
        End Set
        Get
            Return mRelativLeft
        End Get
    End Property

    Public Property RelativTop() As Single
        Set(ByVal Value As Single)
            mRelativTop = Value
        End Set
        Get
            Return mRelativTop
        End Get
    End Property

    Public Property RelativHeight() As Single
        Set(ByVal Value As Single)
            mRelativHeight = Value
        End Set
        Get
            Return mRelativHeight
        End Get
    End Property

    Public Property RelativWidth() As Single
        Set(ByVal Value As Single)
            mRelativWidth = Value
        End Set
        Get
            Return mRelativWidth
        End Get
    End Property

#End Region

#Region "PictureBox"
    ''' <summary>
    ''' A resize handle: a picture box that also remembers the position it was last placed at, so a
    ''' drag can be measured against it.
    ''' </summary>
    Protected Class cAnfasser
        Inherits System.Windows.Forms.PictureBox

        Private mRettLeftPos As Integer
        Private mRettTopPos As Integer


        ''' <summary>
        ''' Left position recorded at placement; the drag's horizontal shift is this minus the
        ''' current Left.
        ''' </summary>
        Public Property RettLeftPos() As Integer
            Set(ByVal Value As Integer)
                mRettLeftPos = Value
            End Set
            Get
                Return mRettLeftPos
            End Get
        End Property

        ''' <summary>
        ''' Top position recorded at placement; the drag's vertical shift is this minus the current
        ''' Top.
        ''' </summary>
        Public Property RettTopPos() As Integer
            Set(ByVal Value As Integer)
                mRettTopPos = Value
            End Set
            Get
                Return mRettTopPos
            End Get
        End Property


    End Class
#End Region


End Class
