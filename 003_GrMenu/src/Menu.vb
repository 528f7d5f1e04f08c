' Draws a vertical menu whose items can hold child items, and reports clicks on items that have no
' children. Callers build a tree of grMenuItem objects in MenuItems. Positionieren flattens the
' visible part of that tree into inItems, which holds the top-level items plus the children of
' every expanded item, each with its depth. Ebene_Paint then lays out each entry's rectangle,
' stores it in the entry, and draws everything into an off-screen bitmap. The mouse handlers
' hit-test against those stored rectangles to track the item under the cursor. On release they
' toggle expansion or raise MenuClick, then rebuild the list and repaint.
Namespace GrMenu
Public Class Menu

#Region " Klassen "

    'Intern
    Protected Class iItems
        Inherits CollectionBase

        Public Sub New()
            MyBase.List.Clear()
        End Sub

        ''' <summary>
        ''' Entries keep the order in which CreateItems adds them, which is the top-to-bottom
        ''' display order that painting and hit testing both rely on.
        ''' </summary>
        Public Sub Add(ByVal Itm As InnerItem)
            MyBase.List.Add(Itm)
        End Sub

    End Class

    'Intern
    Protected Class InnerItem
        ''' <summary>
        ''' Screen rectangle of this entry, assigned by Ebene_Paint on every paint and read by the
        ''' mouse handlers for hit testing. It stays an empty Rectangle until the first paint after
        ''' the entry is created, so Contains returns False for it until then.
        ''' </summary>
        Private mrec As Rectangle
        Private mItm As grMenuItem = Nothing
        ''' <summary>
        ''' Copied from the menu item's Height when the flat list is built; Ebene_Paint uses it as
        ''' the entry's rectangle height.
        ''' </summary>
        Private mHeight As Integer = 0
        ''' <summary>
        ''' Nesting depth: 0 for top-level items, 1 for their children, and so on. Any value above 0
        ''' makes Ebene_Paint use the sub-level style fields instead of the top-level ones.
        ''' </summary>
        Private mEbene As Integer = 0

        Public Sub New()

        End Sub

        Property Height() As Integer
            Get
                Return mHeight
            End Get
            Set(ByVal Value As Integer)
                mHeight = Value
            End Set
        End Property

        Property Ebene() As Integer
            Get
                Return mEbene
            End Get
            Set(ByVal Value As Integer)
                mEbene = Value
            End Set
        End Property

        Property rec() As Rectangle
            Get
                Return mrec
            End Get
            Set(ByVal Value As Rectangle)
                mrec = Value
            End Set
        End Property

        Property Itm() As grMenuItem
            Get
                Return mItm
            End Get
            Set(ByVal Value As grMenuItem)
                mItm = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Public node of the menu tree, holding its caption, optional picture, height in pixels, child
    ''' items and an expanded flag. The control reads these values each time it rebuilds or paints.
    ''' </summary>
    Public Class grMenuItem
        Private mText As String = ""
        Private mPicture As Bitmap = Nothing
        ''' <summary>
        ''' Pixel height of the item's row. Positionieren adds it to TotaleItemHöhe, and Ebene_Paint
        ''' uses it as the row rectangle height.
        ''' </summary>
        Private mHeight As Integer = 40
        ''' <summary>
        ''' Each item owns its own child collection. CreateItems descends into it only while Expand
        ''' is True; otherwise the children stay hidden but keep their own flags.
        ''' </summary>
        Private mMenuItems As New grMenuItems
        Private mExpand As Boolean = False
        ''' <summary>
        ''' Not read by the control. MenuClick passes the whole item, so a handler can read Tag to
        ''' identify it.
        ''' </summary>
        Private mTag As Object

        Public Sub New()

        End Sub

        Public Property Tag() As Object
            Get
                Return mTag
            End Get
            Set(ByVal Value As Object)
                mTag = Value
            End Set
        End Property

        Public Property Height() As Integer
            Get
                Return mHeight
            End Get
            Set(ByVal Value As Integer)
                mHeight = Value
            End Set
        End Property

        Public Property MenuItems() As grMenuItems
            Get
                Return mMenuItems
            End Get
            Set(ByVal Value As grMenuItems)
                mMenuItems = Value
            End Set
        End Property

        Public Property Expand() As Boolean
            Get
                Return mExpand
            End Get
            Set(ByVal Value As Boolean)
                mExpand = Value
            End Set
        End Property

        Public Property Picture() As Bitmap
            Get
                Return mPicture
            End Get
            Set(ByVal Value As Bitmap)
                mPicture = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return mText
            End Get
            Set(ByVal Value As String)
                mText = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Typed list of menu items, used both for the control's top level and for every item's
    ''' children.
    ''' </summary>
    Public Class grMenuItems
        Inherits CollectionBase

        Public Sub New()
            MyBase.List.Clear()
        End Sub

        ''' <summary>
        ''' Casts the stored object back to grMenuItem. The property is Friend, so code outside this
        ''' assembly reaches items by enumeration instead.
        ''' </summary>
        Friend Default ReadOnly Property Item(ByVal index As Integer) As grMenuItem
            Get
                Return CType(List(index), grMenuItem)
            End Get
        End Property

        ''' <summary>
        ''' Creates the item, appends it and returns it so the caller can fill in its properties
        ''' afterwards. Adding does not repaint; the item appears after the next Positionieren,
        ''' which runs through Neuzeichnen, a resize or a click.
        ''' </summary>
        Public Function AddNew() As grMenuItem
            Dim Itm As New grMenuItem
            MyBase.List.Add(Itm)
            Return Itm
        End Function

        Public Sub Add(ByVal Itm As grMenuItem)
            MyBase.List.Add(Itm)
        End Sub

        ''' <summary>
        ''' CollectionBase raises an ArgumentException if the item is not in this list.
        ''' </summary>
        Public Sub Remove(ByVal Itm As grMenuItem)
            MyBase.List.Remove(Itm)
        End Sub

    End Class

#End Region

    ''' <summary>
    ''' Raised on mouse release over an item that has no children; items that have children toggle
    ''' their expansion instead of raising it.
    ''' </summary>
    Public Event MenuClick(ByVal Button As grMenuItem)

    ''' <summary>
    ''' Used as the width and height of each corner arc, so it is the corner diameter. A value above
    ''' 0 draws a rounded background and clips the control's Region to that shape; 0 or below draws
    ''' a square background and leaves the Region unchanged.
    ''' </summary>
    Private mBackRadius As Integer = 30
    Private mBackColor1 As Color = Color.Blue
    Private mBackColor2 As Color = Color.LightSkyBlue
    Private mBackVerlauf As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    Private mBackFrameVerlauf As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    Private mBackFrameColor1 As Color = Color.DarkBlue
    Private mBackFrameColor2 As Color = Color.CornflowerBlue
    ''' <summary>
    ''' Pen width of the background frame. It is also the inset of iInRec from the control's edges.
    ''' </summary>
    Private mBackFrameWidth As Integer = 2

    ''' <summary>
    ''' For rounded top-level items, a value of 0 or below selects a pill shape whose ends are half
    ''' circles as tall as the row. A positive value draws corner arcs of that diameter instead.
    ''' </summary>
    Private mItemRadius As Integer = 0
    Private mItemRadiusEbene As Integer = 12
    Private mItemColor1 As Color = Color.SeaGreen
    Private mItemColor2 As Color = Color.YellowGreen
    Private mFontColor As Color = Color.Yellow
    Private mItemColorE1 As Color = Color.Aqua
    Private mItemColorE2 As Color = Color.Aquamarine
    Private mFontColorEbene As Color = Color.DarkBlue

    Private mItemVerlauf As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
    Private mItemVerlaufEbene As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    Private mItemFrameVerlauf As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Vertical
    Private mItemFrameVerlaufEbene As System.Drawing.Drawing2D.LinearGradientMode = Drawing2D.LinearGradientMode.Horizontal
    Private mItemFrameColor1 As Color = Color.Violet
    Private mItemFrameColor2 As Color = Color.Yellow
    Private mItemFrameColor1Ebene As Color = Color.Chartreuse
    Private mItemFrameColor2Ebene As Color = Color.Crimson
    Private mItemFrameWidth As Integer = 2

    ''' <summary>
    ''' True draws top-level rows as paths, using the radius rule above; False draws plain
    ''' rectangles and ignores the radius.
    ''' </summary>
    Private mRoundButton As Boolean = True
    Private mRoundButtonEbene As Boolean = False

    ''' <summary>
    ''' Gap in pixels between rows, and between the rows and the inner area, applied both
    ''' horizontally and vertically.
    ''' </summary>
    Private mAbstand As Integer = 3

    ''' <summary>
    ''' The whole client area minus one pixel in width and height, so the right and bottom edges of
    ''' a frame drawn on it stay visible.
    ''' </summary>
    Private iBasRec As Rectangle
    ''' <summary>
    ''' Area inside the background frame. Paint reads only its X, Y and Width to place the rows.
    ''' </summary>
    Private iInRec As Rectangle

    ''' <summary>
    ''' Sum of the heights of the visible items, reset and recomputed by each Positionieren.
    ''' </summary>
    Private TotaleItemHöhe As Integer = 0

    ''' <summary>
    ''' Replaced as a whole on every rebuild, so any InnerItem held from an earlier build, such as
    ''' AktivesItem, no longer matches an entry.
    ''' </summary>
    Private inItems As iItems

    Private iItemRec As Rectangle
    Private cItems As New grMenuItems

    Private MausX As Integer = 0
    Private MausY As Integer = 0
    ''' <summary>
    ''' Entry under the mouse or last pressed. Paint draws it with inverted colors, and MouseUp acts
    ''' on it.
    ''' </summary>
    Private AktivesItem As InnerItem = Nothing

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Like the other style properties below, the setter only stores the value. Layout and drawing
    ''' pick it up on the next Positionieren and paint.
    ''' </summary>
    Public Property AbstandVomRand() As Integer
        Get
            Return mAbstand
        End Get
        Set(ByVal Value As Integer)
            mAbstand = Value
        End Set
    End Property

    Public Property BackFrameColor1() As Color
        Get
            Return mBackFrameColor1
        End Get
        Set(ByVal Value As Color)
            mBackFrameColor1 = Value
        End Set
    End Property

    Public Property BackFrameColor2() As Color
        Get
            Return mBackFrameColor2
        End Get
        Set(ByVal Value As Color)
            mBackFrameColor2 = Value
        End Set
    End Property

    Public Property BackColor1() As Color
        Get
            Return mBackColor1
        End Get
        Set(ByVal Value As Color)
            mBackColor1 = Value
        End Set
    End Property

    Public Property BackColor2() As Color
        Get
            Return mBackColor2
        End Get
        Set(ByVal Value As Color)
            mBackColor2 = Value
        End Set
    End Property

    Public Property BackRadius() As Integer
        Get
            Return mBackRadius
        End Get
        Set(ByVal Value As Integer)
            mBackRadius = Value
        End Set
    End Property

    Public Property BackFrameWidth() As Integer
        Get
            Return mBackFrameWidth
        End Get
        Set(ByVal Value As Integer)
            mBackFrameWidth = Value
        End Set
    End Property

    Public Property BackFrameVerlauf() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return mBackFrameVerlauf
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.LinearGradientMode)
            mBackFrameVerlauf = Value
        End Set
    End Property

    Public Property BackVerlauf() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return mBackVerlauf
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.LinearGradientMode)
            mBackVerlauf = Value
        End Set
    End Property

    Public Property FontColor() As Color
        Get
            Return mFontColor
        End Get
        Set(ByVal Value As Color)
            mFontColor = Value
        End Set
    End Property

    Public Property FontColorEbene() As Color
        Get
            Return mFontColorEbene
        End Get
        Set(ByVal Value As Color)
            mFontColorEbene = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the collection takes effect on the next rebuild. Expanded states belong to the
    ''' items themselves, so they travel with the new tree.
    ''' </summary>
    Public Property MenuItems() As grMenuItems
        Get
            Return cItems
        End Get
        Set(ByVal Value As grMenuItems)
            cItems = Value
        End Set
    End Property

    Public Property RoundButton() As Boolean
        Get
            Return mRoundButton
        End Get
        Set(ByVal Value As Boolean)
            mRoundButton = Value
        End Set
    End Property

    Public Property RoundButtonEbene() As Boolean
        Get
            Return mRoundButtonEbene
        End Get
        Set(ByVal Value As Boolean)
            mRoundButtonEbene = Value
        End Set
    End Property

    Public Property ItemFrameColor1() As Color
        Get
            Return mItemFrameColor1
        End Get
        Set(ByVal Value As Color)
            mItemFrameColor1 = Value
        End Set
    End Property

    Public Property ItemFrameColor1Ebene() As Color
        Get
            Return mItemFrameColor1Ebene
        End Get
        Set(ByVal Value As Color)
            mItemFrameColor1Ebene = Value
        End Set
    End Property

    Public Property ItemFrameColor2() As Color
        Get
            Return mItemFrameColor2
        End Get
        Set(ByVal Value As Color)
            mItemFrameColor2 = Value
        End Set
    End Property

    Public Property ItemFrameColor2Ebene() As Color
        Get
            Return mItemFrameColor2Ebene
        End Get
        Set(ByVal Value As Color)
            mItemFrameColor2Ebene = Value
        End Set
    End Property

    Public Property ItemColor1() As Color
        Get
            Return mItemColor1
        End Get
        Set(ByVal Value As Color)
            mItemColor1 = Value
        End Set
    End Property

    Public Property ItemColor2() As Color
        Get
            Return mItemColor2
        End Get
        Set(ByVal Value As Color)
            mItemColor2 = Value
        End Set
    End Property

    Public Property ItemColorEbene1() As Color
        Get
            Return mItemColorE1
        End Get
        Set(ByVal Value As Color)
            mItemColorE1 = Value
        End Set
    End Property

    Public Property ItemColorEbene2() As Color
        Get
            Return mItemColorE2
        End Get
        Set(ByVal Value As Color)
            mItemColorE2 = Value
        End Set
    End Property

    Public Property ItemRadius() As Integer
        Get
            Return mItemRadius
        End Get
        Set(ByVal Value As Integer)
            mItemRadius = Value
        End Set
    End Property

    Public Property ItemRadiusEbene() As Integer
        Get
            Return mItemRadiusEbene
        End Get
        Set(ByVal Value As Integer)
            mItemRadiusEbene = Value
        End Set
    End Property

    Public Property ItemFrameWidth() As Integer
        Get
            Return mItemFrameWidth
        End Get
        Set(ByVal Value As Integer)
            mItemFrameWidth = Value
        End Set
    End Property

    Public Property ItemFrameVerlauf() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return mItemFrameVerlauf
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.LinearGradientMode)
            mItemFrameVerlauf = Value
        End Set
    End Property

    Public Property ItemFrameVerlaufEbene() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return mItemFrameVerlaufEbene
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.LinearGradientMode)
            mItemFrameVerlaufEbene = Value
        End Set
    End Property

    Public Property ItemVerlauf() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return mItemVerlauf
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.LinearGradientMode)
            mItemVerlauf = Value
        End Set
    End Property

    Public Property ItemVerlaufEbene() As System.Drawing.Drawing2D.LinearGradientMode
        Get
            Return mItemVerlaufEbene
        End Get
        Set(ByVal Value As System.Drawing.Drawing2D.LinearGradientMode)
            mItemVerlaufEbene = Value
        End Set
    End Property

    ''' <summary>
    ''' Left empty so the background is not erased before each paint. Ebene_Paint copies a full-size
    ''' bitmap over the client area, and an erase beforehand could show as flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds the visible list after callers change items or expand states. It does not
    ''' invalidate the control, so the new layout appears on the next paint. The Static flag is kept
    ''' per instance and skips nested calls while a rebuild is running.
    ''' </summary>
    Public Sub Neuzeichnen()
        Static InneNeuzeichnen As Boolean
        If InneNeuzeichnen Then Exit Sub
        InneNeuzeichnen = True
        Positionieren()
        InneNeuzeichnen = False
    End Sub

#Region " MouseEvents "

    ''' <summary>
    ''' Clearing the hover entry and repainting ensures no row stays highlighted once the cursor is
    ''' outside the control.
    ''' </summary>
    Private Sub Menu_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        AktivesItem = Nothing
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Hit-tests in list order and takes the first entry whose stored rectangle contains the point.
    ''' It repaints only when the hovered entry changes. Moving within one row sets nothing new.
    ''' Moving from a row into the gap between rows clears AktivesItem and repaints once. Further
    ''' moves inside the gap find both old and new as Nothing, so no repaint follows.
    ''' </summary>
    Private Sub Ebene_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim ZeichneNeu As Boolean = True
        Dim AlteAktivesItem As InnerItem = Nothing

        If Not IsNothing(AktivesItem) Then
            AlteAktivesItem = AktivesItem
        End If
        MausX = e.X
        MausY = e.Y

        Dim AktivesGefunden As Boolean = False
        Dim itm As InnerItem = Nothing

        For Each itm In inItems
            If itm.rec.Contains(MausX, MausY) Then
                AktivesGefunden = True
                Exit For
            End If
        Next

        If AktivesGefunden = True Then
            AktivesItem = itm
        Else
            AktivesItem = Nothing
        End If

        If Not IsNothing(AktivesItem) And Not IsNothing(AlteAktivesItem) Then
            ' InnerItem does not override Equals, so this compares references. Only the very same
            ' entry counts as unchanged.
            If AktivesItem.Equals(AlteAktivesItem) Then
                ZeichneNeu = False
            End If

        ElseIf IsNothing(AktivesItem) And IsNothing(AlteAktivesItem) Then
            ZeichneNeu = False
        End If

        If ZeichneNeu Then
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Marks the pressed row as active and repaints it. A press outside every row leaves
    ''' AktivesItem as MouseMove last set it.
    ''' </summary>
    Private Sub Ebene_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        MausX = e.X
        MausY = e.Y

        Dim AktivesGefunden As Boolean = False
        Dim itm As InnerItem = Nothing

        For Each itm In inItems
            If itm.rec.Contains(e.X, e.Y) Then
                AktivesGefunden = True
                Exit For
            End If
        Next

        If AktivesGefunden = True Then
            AktivesItem = itm
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Acts on AktivesItem as the mouse handlers last set it, with no fresh hit test at the release
    ''' point, and reacts to any button. A release over a gap between rows does nothing, because
    ''' MouseMove has already cleared AktivesItem.
    ''' </summary>
    Private Sub Ebene_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If Not IsNothing(AktivesItem) Then
            Dim GrItem As grMenuItem = AktivesItem.Itm
            ' Rows with children only toggle their expanded state; only rows without children
            ' raise MenuClick.
            If GrItem.MenuItems.Count > 0 Then
                'Expander
                If GrItem.Expand Then
                    GrItem.Expand = False
                Else
                    Dim GI As grMenuItem
                    ' When a top-level item opens, every top-level item is collapsed first, so at
                    ' most one top-level branch is open at a time. Expanded states below the top
                    ' level are not touched here.
                    If CType(cItems, System.Collections.IList).Contains(GrItem) Then
                        For Each GI In cItems
                            GI.Expand = False
                        Next
                    End If
                    GrItem.Expand = True
                End If
            Else
                ' Raised before anything collapses, so a handler still sees the expanded path that
                ' led to the clicked item.
                RaiseEvent MenuClick(GrItem)

                Dim InItm As InnerItem
                ' Clears Expand on every visible entry, which collapses the whole menu after a
                ' click. Items under collapsed parents are not in inItems and keep their flags, so
                ' they reappear expanded when their parent reopens.
                For Each InItm In inItems
                    InItm.Itm.Expand = False
                Next
            End If

            ' Cleared before the rebuild, because Positionieren replaces every entry and the old
            ' reference would match nothing.
            AktivesItem = Nothing

            Positionieren()
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds because iBasRec and iInRec depend on the control's size. The per-instance Static
    ''' flag skips a resize raised while a rebuild is already running.
    ''' </summary>
    Private Sub Ebene_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Static InneReSize As Boolean
        If InneReSize Then Exit Sub
        InneReSize = True
        Positionieren()
        InneReSize = False
    End Sub

#End Region

#Region " Private Member "

    ''' <summary>
    ''' Baut die sichtbaren Items neu auf und setzt die Rechtecke: iBasRec ist der ganze Hintergrund,
    ''' iInRec die Fläche innerhalb des Rahmens, so hoch wie die sichtbaren Items mit ihren Abständen.
    ''' Die oberste Ebene ist 0.
    ''' </summary>
    Private Sub Positionieren()
        ' A fresh list and total on every call, so entries that are no longer visible simply drop
        ' out.
        inItems = New iItems
        TotaleItemHöhe = 0
        ' Starting at -1 lets CreateItems increment the depth to 0 for the top level.
        CreateItems(cItems, -1)

        ' The Max calls keep both sides at least 1 even for a zero-sized control. A 200×300
        ' control gives 0,0,199,299.
        iBasRec = New Rectangle(0, 0, Math.Max(Me.Width - 1, 1), Math.Max(Me.Height - 1, 1))
        ' Height is the row heights plus one gap per row and one extra gap. Three rows of 40 with
        ' a gap of 3 give 120 + 12 = 132. With a frame width of 2, the width is 199 − 4 = 195 and
        ' the origin is 2,2.
        iInRec = New Rectangle(mBackFrameWidth, mBackFrameWidth, iBasRec.Width - mBackFrameWidth * 2, _
                               TotaleItemHöhe + mAbstand * (inItems.Count + 1))
    End Sub

    ''' <summary>
    ''' Walks the tree depth-first and adds each item before its children, so child rows sit
    ''' directly under their parent. For A (expanded, children A1 and A2) followed by B, the list is
    ''' A(0), A1(1), A2(1), B(0). The depth parameter is incremented once on entry and shared by all
    ''' items at that level.
    ''' </summary>
    Private Sub CreateItems(ByVal MenuItems As grMenuItems, ByVal Ebene As Integer)
        Ebene = Ebene + 1
        Dim EItem As InnerItem
        Dim GItem As grMenuItem

        For Each GItem In MenuItems
            EItem = New InnerItem

            TotaleItemHöhe = TotaleItemHöhe + GItem.Height

            EItem.Height = GItem.Height
            EItem.Ebene = Ebene
            EItem.Itm = GItem
            inItems.Add(EItem)

            'Unter-Menu
            If GItem.Expand Then
                CreateItems(GItem.MenuItems, Ebene)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The per-instance Static flag skips a paint that starts while another is running. Everything
    ''' is drawn into a bitmap first and copied to the screen in one step.
    ''' </summary>
    Private Sub Ebene_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Static ZeichneNeu As Boolean
        If ZeichneNeu Then Exit Sub
        ZeichneNeu = True

        Dim buff As New Bitmap(Me.Width, Me.Height, e.Graphics)
        Dim bgr As Graphics = Graphics.FromImage(buff)
        bgr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim grP As Drawing2D.GraphicsPath = Nothing

        Dim logBrush As New Drawing2D.LinearGradientBrush( _
                                            iBasRec, mBackColor1, mBackColor2, mBackVerlauf)

        'Hintergrund mit Rahmen
        If mBackRadius > 0 Then
            grP = CreateGraphicsPath(iBasRec, mBackRadius)
            ' The old Region is disposed only after the new one is set, so the control never
            ' points to a disposed Region.
            Dim alteRegion As Region = Me.Region
            Me.Region = New Region(grP)
            If Not IsNothing(alteRegion) Then alteRegion.Dispose()
            bgr.FillPath(logBrush, grP)
            If mBackFrameWidth > 0 Then
                Dim pe As Pen
                ' The frame path is inset by half the pen width. A pen stroke is centered on its
                ' path, so without the inset half the frame would fall outside the clipping
                ' Region.
                grP.Dispose()
                grP = CreateGraphicsPathFrame(iBasRec, mBackRadius, mBackFrameWidth)
                Dim logBrushR As New Drawing2D.LinearGradientBrush( _
                                                     iBasRec, mBackFrameColor1, mBackFrameColor2, mBackFrameVerlauf)
                pe = New Pen(logBrushR, mBackFrameWidth)
                If Not (grP Is Nothing) Then bgr.DrawPath(pe, grP)
                logBrushR.Dispose()
                pe.Dispose()
            End If
        Else 'Hintergrund kantig
            Dim logBrushR As New Drawing2D.LinearGradientBrush( _
                                                iBasRec, mBackColor1, mBackColor2, mBackVerlauf)
            bgr.FillRectangle(logBrush, iBasRec)
            logBrushR.Dispose()
            If mBackFrameWidth > 0 Then
                Dim pe As Pen
                Dim logBrushRahmen As New Drawing2D.LinearGradientBrush( _
                                                    iBasRec, mBackFrameColor1, mBackFrameColor2, mBackFrameVerlauf)
                pe = New Pen(logBrushRahmen, mBackFrameWidth)
                ' iBasRec is one pixel smaller than the client, so the right and bottom frame
                ' edges land inside the bitmap.
                bgr.DrawRectangle(pe, iBasRec)
                logBrushRahmen.Dispose()
                pe.Dispose()
            End If

        End If
        logBrush.Dispose()

        'ItemsZeichnen
        Dim schrift As SolidBrush = Nothing
        Dim mfont As StringFormat = New StringFormat
        Dim mColor1 As Color = mItemColor1
        Dim mColor2 As Color = mItemColor2
        Dim mRound As Boolean
        Dim mRadius As Integer
        Dim iFontColor As Color
        Dim iItemVerlauf As System.Drawing.Drawing2D.LinearGradientMode
        Dim iItemFrameVerlauf As System.Drawing.Drawing2D.LinearGradientMode
        Dim iItemFrameColor1 As Color
        Dim iItemFrameColor2 As Color
        Dim sfRec As RectangleF

        mfont.Alignment = StringAlignment.Center
        mfont.LineAlignment = StringAlignment.Center

        ' The first row starts one gap below the top of the inner area.
        Dim ItmY As Integer = iInRec.Y + mAbstand
        Dim ItmRec As Rectangle

        For Each itm As InnerItem In inItems

            ' Depth 0 uses the top-level style set, and every deeper level shares the sub-level
            ' set.
            If itm.Ebene > 0 Then
                mColor1 = mItemColorE1
                mColor2 = mItemColorE2
                mRound = mRoundButtonEbene
                mRadius = mItemRadiusEbene
                iFontColor = mFontColorEbene
                iItemVerlauf = mItemVerlaufEbene
                iItemFrameVerlauf = mItemFrameVerlaufEbene
                iItemFrameColor1 = mItemFrameColor1Ebene
                iItemFrameColor2 = mItemFrameColor2Ebene
            Else
                mColor1 = mItemColor1
                mColor2 = mItemColor2
                mRound = mRoundButton
                mRadius = mItemRadius
                iFontColor = mFontColor
                iItemVerlauf = mItemVerlauf
                iItemFrameVerlauf = mItemFrameVerlauf
                iItemFrameColor1 = mItemFrameColor1
                iItemFrameColor2 = mItemFrameColor2
            End If

            ' Each row's rectangle is computed here and stored for hit testing. With a frame of 2,
            ' a gap of 3 and an inner width of 195, rows get X 5 and width 189. The first 40-pixel
            ' row sits at Y 5, and the next at 5 + 40 + 3 = 48.
            ItmRec = New Rectangle(iInRec.X + mAbstand, ItmY, iInRec.Width - mAbstand * 2, itm.Height)
            itm.rec = ItmRec
            ItmY = ItmY + (itm.rec.Height + mAbstand)

            Dim grItem As grMenuItem = itm.Itm

            If mRound Then
                ' The previous path is disposed before a new one is made. Whatever path is left
                ' after the loop is disposed once the loop ends.
                If Not IsNothing(grP) Then grP.Dispose()
                If mRadius > 0 Then
                    grP = CreateGraphicsPath(ItmRec, mRadius)
                Else
                    grP = CreateGraphicsPathRound(ItmRec)
                End If

                Dim brush As Drawing2D.LinearGradientBrush
                'MouseOverItem umkehren
                If itm.Equals(AktivesItem) Then
                    brush = New Drawing2D.LinearGradientBrush( _
                                                    ItmRec, ColorReversible(mColor1), ColorReversible(mColor2), iItemVerlauf)
                Else
                    brush = New Drawing2D.LinearGradientBrush( _
                                        ItmRec, mColor1, mColor2, iItemVerlauf)
                End If
                bgr.FillPath(brush, grP)
                brush.Dispose()
                If mItemFrameWidth > 0 Then
                    Dim pe As Pen
                    ' The fill path is swapped for an inset frame path, following the same
                    ' half-pen-width rule as the background frame.
                    grP.Dispose()
                    If mRadius > 0 Then
                        grP = CreateGraphicsPathFrame(ItmRec, mRadius, mItemFrameWidth)
                    Else
                        grP = CreateGraphicsPathRoundFrame(ItmRec, mItemFrameWidth)
                    End If
                    Dim logBrushR As New Drawing2D.LinearGradientBrush( _
                                                        ItmRec, iItemFrameColor1, iItemFrameColor2, iItemFrameVerlauf)
                    pe = New Pen(logBrushR, mItemFrameWidth)
                    If Not (grP Is Nothing) Then bgr.DrawPath(pe, grP)
                    logBrushR.Dispose()
                    pe.Dispose()
                End If

            Else 'Hintergrund kantig
                Dim brush As Drawing2D.LinearGradientBrush
                If itm.Equals(AktivesItem) Then
                    brush = New Drawing2D.LinearGradientBrush( _
                                        ItmRec, ColorReversible(mColor1), ColorReversible(mColor2), iItemVerlauf)
                Else
                    brush = New Drawing2D.LinearGradientBrush( _
                                    ItmRec, mColor1, mColor2, iItemVerlauf)
                End If
                bgr.FillRectangle(brush, ItmRec)
                brush.Dispose()
                If mItemFrameWidth > 0 Then
                    Dim pe As Pen
                    Dim logBrushR As New Drawing2D.LinearGradientBrush( _
                                                        ItmRec, iItemFrameColor1, iItemFrameColor2, iItemFrameVerlauf)
                    pe = New Pen(logBrushR, mItemFrameWidth)
                    bgr.DrawRectangle(pe, ItmRec)
                    logBrushR.Dispose()
                    pe.Dispose()
                End If
            End If

            ' The text area is kept vertically inside the row's frame; its horizontal extent
            ' depends on whether a picture is drawn.
            sfRec.Y = ItmRec.Y + mItemFrameWidth
            sfRec.Height = ItmRec.Height - mItemFrameWidth * 2

            'Picture
            If Not IsNothing(grItem.Picture) Then

                Dim pheight As Integer = grItem.Picture.Height
                Dim pwidth As Integer = grItem.Picture.Width
                ' Both operands are Integers, but / divides in floating point, so a 64×32 picture
                ' gives a ratio of 2.0 rather than a truncated value.
                Dim VerhältnisWH As Single = pwidth / pheight
                Dim PicRec As Rectangle

                If mRound Then
                    Dim pwidth2 As Integer
                    Dim pheight2 As Integer
                    Dim pY2 As Integer
                    Dim pX2 As Integer
                    ' The picture starts a third of the row height in from the left, which keeps
                    ' it off the rounded end. It fills the frame interior height minus one pixel
                    ' on each side, and its width follows the aspect ratio. For a 40-pixel row
                    ' with a frame of 2 and a 64×32 picture, that gives X + 13, height 34 and
                    ' width 68.
                    pX2 = CInt(ItmRec.X + ItmRec.Height / 3)
                    pY2 = ItmRec.Y + mItemFrameWidth + 1
                    pheight2 = ItmRec.Height - (mItemFrameWidth * 2) - 2
                    pwidth2 = CInt(pheight2 * VerhältnisWH)
                    PicRec = New Rectangle(pX2, pY2, pwidth2, pheight2)
                Else
                    ' For square rows, the frame allowance is subtracted after scaling the full
                    ' row height. The same 40-pixel row and 64×32 picture give width 80 − 4 − 2 =
                    ' 74 and height 34.
                    PicRec = New Rectangle(ItmRec.X + mItemFrameWidth + 1, ItmRec.Y + mItemFrameWidth + 1, _
                                                     CInt(ItmRec.Height * VerhältnisWH - (mItemFrameWidth * 2) - 2), _
                                                     ItmRec.Height - (mItemFrameWidth * 2) - 2)
                End If

                bgr.DrawImage(grItem.Picture, PicRec)
                ' The text area is shifted right by the picture width and narrowed by the same
                ' amount. The text is then centered in what remains.
                sfRec.X = ItmRec.X + mItemFrameWidth + PicRec.Width
                sfRec.Width = ItmRec.Width - mItemFrameWidth * 2 - PicRec.Width
            Else
                sfRec.X = ItmRec.X + mItemFrameWidth
                sfRec.Width = ItmRec.Width - mItemFrameWidth * 2
            End If


            'TextItems
            If itm.Equals(AktivesItem) Then 'MouseOver Item
                schrift = New SolidBrush(ColorReversible(iFontColor))
            Else
                schrift = New SolidBrush(iFontColor)
            End If
            bgr.DrawString(grItem.Text, Me.Font, schrift, sfRec, mfont)
            schrift.Dispose()
        Next

        If Not IsNothing(schrift) Then schrift.Dispose()
        If Not IsNothing(mfont) Then mfont.Dispose()
        If Not IsNothing(grP) Then grP.Dispose()

        ' Drawn unscaled at 0,0, because the bitmap already has the client size.
        e.Graphics.DrawImageUnscaled(buff, 0, 0)
        If Not IsNothing(bgr) Then bgr.Dispose()
        buff.Dispose()

        ' Resetting the flag allows the next paint to run.
        ZeichneNeu = False
    End Sub

    ''' <summary>
    ''' Same rounded shape as CreateGraphicsPath, but inset by half the pen width (breit \ 2) so a
    ''' stroke of that width stays inside Rec. For Rec 0,0,199,299, Rad 30 and breit 2, the arc
    ''' boxes sit at 1,1; 168,1; 168,268 and 1,268, each 30×30.
    ''' </summary>
    Private Function CreateGraphicsPathFrame(ByVal Rec As Rectangle, ByVal Rad As Integer, ByVal breit As Integer) As Drawing2D.GraphicsPath
        Dim grP As Drawing2D.GraphicsPath
        Dim OffsD2 As Integer = breit \ 2

        grP = New Drawing2D.GraphicsPath
        With grP
            .AddArc(Rec.X + OffsD2, Rec.Y + OffsD2, Rad, Rad, 180, 90)
            .AddArc(Rec.X + Rec.Width - Rad - OffsD2, Rec.Y + OffsD2, Rad, Rad, 270, 90)
            .AddArc(Rec.X + Rec.Width - Rad - OffsD2, Rec.Y - OffsD2 + Rec.Height - Rad, Rad, Rad, 0, 90)
            .AddArc(Rec.X + OffsD2, Rec.Y + Rec.Height - Rad - OffsD2, Rad, Rad, 90, 90)
            .CloseFigure()
        End With

        Return grP
    End Function

    ''' <summary>
    ''' Adds one 90° arc per corner, clockwise from the top-left arc that starts at 180°.
    ''' GraphicsPath joins consecutive arcs with straight lines, and CloseFigure joins the last arc
    ''' to the first. Rad is the width and height of each arc box, so the corner radius is Rad / 2.
    ''' </summary>
    Private Function CreateGraphicsPath(ByVal Rec As Rectangle, ByVal Rad As Integer) As Drawing2D.GraphicsPath
        Dim grP As Drawing2D.GraphicsPath

        grP = New Drawing2D.GraphicsPath
        With grP
            .AddArc(Rec.X, Rec.Y, Rad, Rad, 180, 90)
            .AddArc(Rec.X + Rec.Width - Rad, Rec.Y, Rad, Rad, 270, 90)
            .AddArc(Rec.X + Rec.Width - Rad, Rec.Y + Rec.Height - Rad, Rad, Rad, 0, 90)
            .AddArc(Rec.X, Rec.Y + Rec.Height - Rad, Rad, Rad, 90, 90)
            .CloseFigure()
        End With
        Return grP
    End Function

    ''' <summary>
    ''' Builds a pill shape. The left arc sweeps 180° from the bottom (90°) through the left side to
    ''' the top, and the right arc sweeps from the top (270°) through the right side to the bottom.
    ''' The closing edges between them form the straight top and bottom. Both arcs are as wide as
    ''' the row is tall.
    ''' </summary>
    Private Function CreateGraphicsPathRound(ByVal Rec As Rectangle) As Drawing2D.GraphicsPath
        Dim grP As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        Dim rcLeft As Rectangle = New Rectangle(Rec.X, Rec.Y, Rec.Height, Rec.Height)
        Dim rcRight As Rectangle = New Rectangle(Rec.X + Rec.Width - Rec.Height, Rec.Y, Rec.Height, Rec.Height)
        Dim l As Boolean = True
        Dim r As Boolean = True

        With grP
            If l Then
                .AddArc(rcLeft, 90, 180)
            Else
                .AddLine(rcLeft.X, rcLeft.Y + rcLeft.Height, rcLeft.X, rcLeft.Y)
            End If
            If r Then
                .AddArc(rcRight, 270, 180)
            Else
                .AddLine(rcRight.X + rcRight.Width, rcRight.Y, rcRight.X + rcRight.Width, rcRight.Y + rcRight.Height)
            End If
            .CloseFigure()
        End With
        Return grP
    End Function

    ''' <summary>
    ''' Pill-shaped frame inset by half the pen width. Each arc box is shortened by the full width
    ''' so its top and bottom stay inside the row. For Rec 5,5,189,40 and breit 2, the arc boxes are
    ''' 6,6,40,38 and 153,6,40,38.
    ''' </summary>
    Private Function CreateGraphicsPathRoundFrame(ByVal Rec As Rectangle, ByVal breit As Integer) As Drawing2D.GraphicsPath
        Dim grP As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath
        Dim OffsD2 As Integer = breit \ 2
        Dim rcLeft As Rectangle = New Rectangle(Rec.X + OffsD2, Rec.Y + OffsD2, Rec.Height, Rec.Height - breit)
        Dim rcRight As Rectangle = New Rectangle(Rec.X - OffsD2 + Rec.Width - Rec.Height, Rec.Y + OffsD2, Rec.Height, Rec.Height - breit)
        Dim l As Boolean = True
        Dim r As Boolean = True

        With grP
            If l Then
                .AddArc(rcLeft, 90, 180)
            Else
                .AddLine(rcLeft.X, rcLeft.Y + rcLeft.Height, rcLeft.X, rcLeft.Y)
            End If
            If r Then
                .AddArc(rcRight, 270, 180)
            Else
                .AddLine(rcRight.X + rcRight.Width, rcRight.Y, rcRight.X + rcRight.Width, rcRight.Y + rcRight.Height)
            End If
            .CloseFigure()
        End With
        Return grP
    End Function

    ''' <summary>
    ''' Inverts the color's RGB bits, then judges the original color's brightness with weights 0.3,
    ''' 0.5 and 0.2. A dark original gives a light inverse, which is brightened further and clamped
    ''' at 255; a light original gives a dark inverse, which is darkened. Blue (0,0,255) scores 51
    ''' and yields yellow (255,255,0). Yellow scores 76 + 128 = 204, since CInt rounds halves to
    ''' even, and yields (0,0,204). The result is always opaque.
    ''' </summary>
    Private Function ColorReversible(ByVal c As Color) As Color
        ' XOR with &HFFFFFF flips the red, green and blue bytes and leaves the alpha byte of the
        ' ARGB value unchanged.
        Dim colorR As Integer = c.ToArgb Xor &HFFFFFF 'Alle Bits umkehren
        Dim newR, newG, newB As Integer
        newR = Color.FromArgb(colorR).R
        newG = Color.FromArgb(colorR).G
        newB = Color.FromArgb(colorR).B

        If CInt(c.R * 0.3) + CInt(c.G * 0.5) + CInt(c.B * 0.2) < 128 Then 'Mindestens eine Fabe Hell oder Farbe vom Nutzer?
            newR = CInt(newR * 1.3)
            newG = CInt(newG * 1.5)
            newB = CInt(newB * 1.2)
            If newR > 255 Then newR = 255
            If newG > 255 Then newG = 255
            If newB > 255 Then newB = 255
        Else
            newR = CInt(newR * 0.7)
            newG = CInt(newG * 0.5)
            newB = CInt(newB * 0.8)
        End If

        Return Color.FromArgb(255, newR, newG, newB)
    End Function

#End Region

End Class
End Namespace
