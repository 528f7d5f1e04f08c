''' <summary>
''' Holds one named set of display settings: counts, switches, colours, fonts, two background
''' strings, toolbar values and two sets of button-level values, all read and changed through
''' properties. Each constructor first fixes the layout ID and then calls LadeAusDB. LadeAusDB reads
''' the matching BLPConfig row by column position and overwrites the declared field defaults,
''' replacing or clamping a few numbers on the way. When no row matches, every field keeps the
''' default declared here. The properties only read and write the fields in memory, with no checks.
''' GetLayouts, KillLayout and IsExistLayoutName use no instance state and work on the whole
''' BLPConfig table by ID.
''' </summary>
Public Class clsLayout
    ''' <summary>
    ''' Built while the fields initialise, before any constructor body runs. VB runs field
    ''' initialisers in declaration order, so this font already exists when the font fields below
    ''' are set to it.
    ''' </summary>
    Private DevFont As Font = StartWEB.Fl.CreateFontsyle("Microsoft Sans Serif;8;0")

    ''' <summary>
    ''' Fallbacks for the numeric settings. They survive as declared only when no row is loaded,
    ''' because LadeAusDB replaces a loaded 0 with its own value. For example, AnzZimmer = 0 gives
    ''' mAnzZim 15, not 20, and TagVor = 0 gives mAnzTagVor 1, not 2.
    ''' </summary>
    Private mAnzTag As Integer = 15
    Private mAnzZim As Integer = 20
    Private mAnzTagVor As Integer = 2
    Private mBreite As Integer = 6
    Private mPfeilTyp As Integer = 1
    Private mSortTyp As Integer = 0
    Private mFeiertag As Boolean = False
    Private mWarteliste As Boolean = False
    Private mDoppel As Boolean = True
    Private mMitBesteller As Boolean = True
    Private mHalbTag As Boolean = True
    Private mVollbildmodus As Boolean = True
    ''' <summary>
    ''' When a row is loaded, each colour field takes the stored integer through Color.FromArgb with
    ''' no zero fallback. A stored 0 therefore gives a colour with alpha 0, which is fully
    ''' transparent.
    ''' </summary>
    Private cReserv As Color = Color.FromArgb(&HFF00FF00)
    Private cAngereist As Color = Color.Red
    Private cAbgereist As Color = Color.Gray
    Private cNoShow As Color = Color.Yellow
    Private cOption As Color = Color.FromArgb(&HFF80FFFF)
    Private cBackMatrix As Color = Color.FromArgb(&HFFEBEBEB)
    ''' <summary>
    ''' Every font field that starts from DevFont refers to that same Font object, not a copy, until
    ''' LadeAusDB assigns a font built from the row.
    ''' </summary>
    Private fReserv As Font = DevFont
    Private fAngereist As Font = DevFont
    Private fAbgereist As Font = DevFont
    Private fNoShow As Font = DevFont
    Private fOption As Font = DevFont
    Private cfReserv As Color = Color.Black
    Private cfAngereist As Color = Color.Black
    Private cfAbgereist As Color = Color.White
    Private cfNoShow As Color = Color.Black
    Private cfOption As Color = Color.Black
    ''' <summary>
    ''' Filled from columns 28 to 34 of the query. This block has no zero or range handling.
    ''' </summary>
    Private cKalenderHeute As Color = Color.LightSkyBlue
    Private fcKalenderWoEnd As Color = Color.Red
    Private fcKalenderDatum As Color = Color.Black
    Private cKalenderWoEnd As Color = Color.LightYellow
    Private cKalenderDatum As Color = Color.FromArgb(&HFFEBEBEB)
    Private fKalenderDatum As Font = DevFont
    Private fKalenderWoEnd As Font = DevFont
    Private fZimmerNormal As Font = DevFont
    Private fcZimmerNormal As Color = Color.Black
    Private fZimmerDoppel As Font = DevFont
    Private fcZimmerDoppel As Color = Color.Red
    Private cZimmerSchnutzig As Color = Color.DarkGray
    Private cZimmerHintergrund As Color = Color.FromArgb(&HFFEBEBEB)

    ''' <summary>
    ''' Row ID used in the WHERE clause of LadeAusDB. The parameterless constructor leaves it at
    ''' "DEFAULT", so that row is the one loaded.
    ''' </summary>
    Private mZimmerSpiegelName As String = "DEFAULT"

    ''' <summary>
    ''' Taken unchanged as strings from columns 41 and 42; nothing in this class parses them.
    ''' </summary>
    Private mHintergrundZimmer As String = ""
    Private mHintergrundRaster As String = ""

    ''' <summary>
    ''' Toolbar values from columns 43 to 52. On load mMenubreite and mAbstand are clamped, and
    ''' mRadiusHintergrund is not.
    ''' </summary>
    Private cForeColorTool As Color = Color.LightSkyBlue
    Private cBackColor1Tool As Color = Color.LightSkyBlue
    Private cBackColor2Tool As Color = Color.LightSkyBlue
    Private cFramColor1Tool As Color = Color.LightSkyBlue
    Private cFramColor2Tool As Color = Color.LightSkyBlue
    Private mVerlaufToolBack As Integer = 0
    Private mVerlaufToolFrame As Integer = 0
    Private mMenubreite As Integer = 8
    Private mAbstand As Integer = 3
    Private mRadiusHintergrund As Integer = 20

    ''' <summary>
    ''' Ebene0 values from columns 53 to 61, loaded without clamps.
    ''' </summary>
    Private cForeColorEbene0 As Color = Color.LightSkyBlue
    Private cBackColor1Ebene0 As Color = Color.LightSkyBlue
    Private cBackColor2Ebene0 As Color = Color.LightSkyBlue
    Private cFramColor1Ebene0 As Color = Color.LightSkyBlue
    Private cFramColor2Ebene0 As Color = Color.LightSkyBlue
    Private mVerlaufEbene0Back As Integer = 0
    Private mVerlaufEbene0Frame As Integer = 0
    Private mEbene0Rundbuttons As Boolean = True
    Private mEbene0Radius As Integer = 0


    ''' <summary>
    ''' Ebene1 values from columns 62 to 70. The declared defaults differ from Ebene0 (rounded
    ''' buttons off, radius 12), but that only matters when no row is loaded.
    ''' </summary>
    Private cForeColorEbene1 As Color = Color.LightSkyBlue
    Private cBackColor1Ebene1 As Color = Color.LightSkyBlue
    Private cBackColor2Ebene1 As Color = Color.LightSkyBlue
    Private cFramColor1Ebene1 As Color = Color.LightSkyBlue
    Private cFramColor2Ebene1 As Color = Color.LightSkyBlue
    Private mVerlaufEbene1Back As Integer = 0
    Private mVerlaufEbene1Frame As Integer = 0
    Private mEbene1Rundbuttons As Boolean = False
    Private mEbene1Radius As Integer = 12

    ''' <summary>
    ''' Heights from columns 71 and 72. On load each is raised to at least 10.
    ''' </summary>
    Private mHochEbene0 As Integer = 35
    Private mHochEbene1 As Integer = 28
    ''' <summary>
    ''' The name must be stored before LadeAusDB runs, because LadeAusDB builds its query from
    ''' mZimmerSpiegelName.
    ''' </summary>
    Friend Sub New(ByVal ZimmerspiegelName As String)
        mZimmerSpiegelName = ZimmerspiegelName
        LadeAusDB()
    End Sub
    ''' <summary>
    ''' Keeps the ID "DEFAULT" and loads that row.
    ''' </summary>
    Friend Sub New()
        LadeAusDB()
    End Sub
#Region " Eigenschaften "
    ''' <summary>
    ''' Read-only, so the ID is fixed at construction. Showing another layout's settings needs a new
    ''' instance.
    ''' </summary>
    Public ReadOnly Property ZimmerspiegelName() As String
        Get
            Return mZimmerSpiegelName
        End Get
    End Property
#End Region

#Region " Methoden "
    ''' <summary>
    ''' Values are fetched by ordinal, so each name's position in Spalten is the index used in the
    ''' Get calls below. Inserting, removing or reordering a name in the list shifts every later
    ''' index, and the Get calls must move with it.
    ''' </summary>
    Private Sub LadeAusDB()

        Dim Spalten As String = "AnzTag,AnzZimmer,TagVor,Breite,Feiertag,Warteliste,Doppelbelegung,Besteller,Halbtag,Vollbildmodus,Pfeile,Sortierung," & _
                                "ResColor,ResFontColor,ResFont," & _
                                "InHausColor,InHausFontColor,InHausFont," & _
                                "AbgereistColor,AbgereistFontColor,AbgereistFont," & _
                                "NoShowColor,NoShowFontColor,NoShowFont," & _
                                "OptionColor,OptionFontColor,OptionFont," & _
                                "MatrixBackColor," & _
                                "HeuteColor,WoEndColor,WoEndFontColor,WoEndFont,DatumColor,DatumFontColor,DatumFont," & _
                                "NormalFont,NormalFontColor,DoppeltFont,DoppeltFontColor,SchmutzigColor,ZimmerBackColor, " & _
                                "HintergrundZimmer, HintergrundRaster," & _
                                "ForeColorTool,BackColor1Tool,BackColor2Tool,FramColor1Tool,FramColor2Tool,VerlaufToolBack,VerlaufToolFrame,Menubreite,Abstand,RadiusHintergrund, " & _
                                "ForeColorEbene0,BackColor1Ebene0,BackColor2Ebene0,FramColor1Ebene0,FramColor2Ebene0,VerlaufEbene0Back,VerlaufEbene0Frame,Ebene0Rundbuttons,Ebene0Radius, " & _
                                "ForeColorEbene1,BackColor1Ebene1,BackColor2Ebene1,FramColor1Ebene1,FramColor2Ebene1,VerlaufEbene1Back,VerlaufEbene1Frame,Ebene1Rundbuttons,Ebene1Radius,HochEbene0,HochEbene1"
        ' ImplantSQL fills the {$} placeholder with the layout ID.
        Dim sql As String = pp.ConDB.ImplantSQL("SELECT " & Spalten & " FROM BLPConfig WHERE ID = {$};", mZimmerSpiegelName)
        Dim RObj As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(sql)
        ' If no row matches, the body never runs and all declared defaults stay. If several rows
        ' matched, each pass overwrites the fields, so the last row read wins.
        Do While RObj.Read()
            With pp.ConDB
                ' For these four counts only an exact 0 is replaced (by 15, 15, 1 and 5). Negative
                ' or large values pass through. Example: AnzTag 0 gives 15, and AnzTag 30 stays
                ' 30.
                mAnzTag = .GetInt(0, RObj) : If mAnzTag = 0 Then mAnzTag = 15
                mAnzZim = .GetInt(1, RObj) : If mAnzZim = 0 Then mAnzZim = 15
                mAnzTagVor = .GetInt(2, RObj) : If mAnzTagVor = 0 Then mAnzTagVor = 1
                mBreite = .GetInt(3, RObj) : If mBreite = 0 Then mBreite = 5
                ' The six switches are taken as returned by GetBool, with no fallback.
                mFeiertag = .GetBool(4, RObj)
                mWarteliste = .GetBool(5, RObj)
                mDoppel = .GetBool(6, RObj)
                mMitBesteller = .GetBool(7, RObj)
                mHalbTag = .GetBool(8, RObj)
                mVollbildmodus = .GetBool(9, RObj)
                ' Arrow and sort types are stored as read, with no range check and no zero
                ' fallback.
                mPfeilTyp = .GetInt(10, RObj)
                mSortTyp = .GetInt(11, RObj)

                ' Each booking-state block reads three consecutive columns: background colour,
                ' text colour, then a font text. The five blocks cover columns 12 to 26.
                cReserv = Color.FromArgb(.GetInt(12, RObj))
                cfReserv = Color.FromArgb(.GetInt(13, RObj))
                ' The font column is a text handed to Fl.CreateFontsyle, of the same
                ' semicolon-separated form as the DevFont literal.
                fReserv = Fl.CreateFontsyle(.GetString(14, RObj))

                cAngereist = Color.FromArgb(.GetInt(15, RObj))
                cfAngereist = Color.FromArgb(.GetInt(16, RObj))
                fAngereist = Fl.CreateFontsyle(.GetString(17, RObj))

                cAbgereist = Color.FromArgb(.GetInt(18, RObj))
                cfAbgereist = Color.FromArgb(.GetInt(19, RObj))
                fAbgereist = Fl.CreateFontsyle(.GetString(20, RObj))

                cNoShow = Color.FromArgb(.GetInt(21, RObj))
                cfNoShow = Color.FromArgb(.GetInt(22, RObj))
                fNoShow = Fl.CreateFontsyle(.GetString(23, RObj))

                cOption = Color.FromArgb(.GetInt(24, RObj))
                cfOption = Color.FromArgb(.GetInt(25, RObj))
                fOption = Fl.CreateFontsyle(.GetString(26, RObj))

                cBackMatrix = Color.FromArgb(.GetInt(27, RObj))

                ' In the query this group runs HeuteColor, WoEndColor, WoEndFontColor, WoEndFont,
                ' then DatumColor, DatumFontColor, DatumFont, and the indexes follow that order.
                ' The index, not the field name, decides which column lands in which field.
                cKalenderHeute = Color.FromArgb(.GetInt(28, RObj))
                cKalenderWoEnd = Color.FromArgb(.GetInt(29, RObj))
                fcKalenderWoEnd = Color.FromArgb(.GetInt(30, RObj))
                fKalenderWoEnd = Fl.CreateFontsyle(.GetString(31, RObj))

                cKalenderDatum = Color.FromArgb(.GetInt(32, RObj))
                fcKalenderDatum = Color.FromArgb(.GetInt(33, RObj))
                fKalenderDatum = Fl.CreateFontsyle(.GetString(34, RObj))

                ' In the room block the font comes before its colour (35/36, 37/38), which is the
                ' reverse of the booking-state blocks above.
                fZimmerNormal = Fl.CreateFontsyle(.GetString(35, RObj))
                fcZimmerNormal = Color.FromArgb(.GetInt(36, RObj))
                fZimmerDoppel = Fl.CreateFontsyle(.GetString(37, RObj))
                fcZimmerDoppel = Color.FromArgb(.GetInt(38, RObj))
                cZimmerSchnutzig = Color.FromArgb(.GetInt(39, RObj))
                cZimmerHintergrund = Color.FromArgb(.GetInt(40, RObj))

                ' The two background strings are stored exactly as read.
                mHintergrundZimmer = .GetString(41, RObj)
                mHintergrundRaster = .GetString(42, RObj)

                cForeColorTool = Color.FromArgb(.GetInt(43, RObj))
                cBackColor1Tool = Color.FromArgb(.GetInt(44, RObj))
                cBackColor2Tool = Color.FromArgb(.GetInt(45, RObj))
                cFramColor1Tool = Color.FromArgb(.GetInt(46, RObj))
                cFramColor2Tool = Color.FromArgb(.GetInt(47, RObj))
                mVerlaufToolBack = .GetInt(48, RObj)
                mVerlaufToolFrame = .GetInt(49, RObj)

                ' Clamped to 2..30, so a stored 0 becomes 2 and 45 becomes 30.
                mMenubreite = .GetInt(50, RObj)
                If mMenubreite < 2 Then mMenubreite = 2
                If mMenubreite > 30 Then mMenubreite = 30
                ' Clamped to 1..10, so 0 becomes 1 and 12 becomes 10.
                mAbstand = .GetInt(51, RObj)
                If mAbstand < 1 Then mAbstand = 1
                If mAbstand > 10 Then mAbstand = 10
                ' This radius gets no bounds, unlike the two values before it.
                mRadiusHintergrund = .GetInt(52, RObj)

                ' The Ebene0 block repeats the toolbar's colour layout, then adds the round-button
                ' flag and the radius, with no clamps.
                cForeColorEbene0 = Color.FromArgb(.GetInt(53, RObj))
                cBackColor1Ebene0 = Color.FromArgb(.GetInt(54, RObj))
                cBackColor2Ebene0 = Color.FromArgb(.GetInt(55, RObj))
                cFramColor1Ebene0 = Color.FromArgb(.GetInt(56, RObj))
                cFramColor2Ebene0 = Color.FromArgb(.GetInt(57, RObj))
                mVerlaufEbene0Back = .GetInt(58, RObj)
                mVerlaufEbene0Frame = .GetInt(59, RObj)
                mEbene0Rundbuttons = .GetBool(60, RObj)
                mEbene0Radius = .GetInt(61, RObj)

                ' The Ebene1 block uses the same layout as Ebene0, shifted by nine columns (62 to
                ' 70).
                cForeColorEbene1 = Color.FromArgb(.GetInt(62, RObj))
                cBackColor1Ebene1 = Color.FromArgb(.GetInt(63, RObj))
                cBackColor2Ebene1 = Color.FromArgb(.GetInt(64, RObj))
                cFramColor1Ebene1 = Color.FromArgb(.GetInt(65, RObj))
                cFramColor2Ebene1 = Color.FromArgb(.GetInt(66, RObj))
                mVerlaufEbene1Back = .GetInt(67, RObj)
                mVerlaufEbene1Frame = .GetInt(68, RObj)
                mEbene1Rundbuttons = .GetBool(69, RObj)
                mEbene1Radius = .GetInt(70, RObj)

                ' Only a lower bound applies: 4 becomes 10, and 80 stays 80.
                mHochEbene0 = .GetInt(71, RObj)
                If mHochEbene0 < 10 Then mHochEbene0 = 10
                mHochEbene1 = .GetInt(72, RObj)
                If mHochEbene1 < 10 Then mHochEbene1 = 10
            End With
        Loop
        ' Releases the reader once the loop is done. No field keeps a reference to it.
        pp.ConDB.ReaderClos(RObj)
    End Sub
    ''' <summary>
    ''' Returns every ID in BLPConfig as a string, in whatever order the database gives, since the
    ''' query has no ORDER BY. An empty table gives an empty list, not Nothing.
    ''' </summary>
    Friend Function GetLayouts() As ArrayList
        Dim list As New ArrayList
        Dim sql As String = "SELECT ID FROM BLPConfig;"
        Dim RObj As OleDb.OleDbDataReader = pp.ConDB.ReaderRead(sql)
        Do While RObj.Read()
            list.Add(pp.ConDB.GetString(0, RObj))
        Loop
        pp.ConDB.ReaderClos(RObj)
        Return list
    End Function
    ''' <summary>
    ''' Deletes each row whose ID equals the name. This instance's fields are not touched, even when
    ''' it loaded that layout.
    ''' </summary>
    Friend Sub KillLayout(ByVal Layoutname As String)
        Dim sql As String = "DELETE FROM BLPConfig WHERE ID={$};"
        sql = pp.ConDB.ImplantSQL(sql, Layoutname)
        pp.ConDB.ExecuteNQ(sql)
    End Sub
    ''' <summary>
    ''' Queries the ID through ExecuteSCString. A result of "" counts as not found, and any other
    ''' result as found.
    ''' </summary>
    Friend Function IsExistLayoutName(ByVal Layoutname As String) As Boolean
        Dim sql As String = "SELECT ID FROM BLPConfig WHERE ID={$};"
        sql = pp.ConDB.ImplantSQL(sql, Layoutname)
        Dim exist As String = pp.ConDB.ExecuteSCString(sql)
        If exist = "" Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region

#Region "Allgemein"
    ''' <summary>
    ''' Setters in this region store values exactly as given. The zero fallbacks of LadeAusDB do not
    ''' apply, so setting 0 here keeps 0.
    ''' </summary>
    Friend Property AnzahlSichtbareTage() As Integer
        Get
            Return mAnzTag
        End Get
        Set(ByVal value As Integer)
            mAnzTag = value
        End Set
    End Property
    Friend Property AnzahlSichtbareZimmer() As Integer
        Get
            Return mAnzZim
        End Get
        Set(ByVal value As Integer)
            mAnzZim = value
        End Set
    End Property
    Friend Property AnzahlTageVorStartdatum() As Integer
        Get
            Return mAnzTagVor
        End Get
        Set(ByVal value As Integer)
            mAnzTagVor = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by mBreite. Its load fallback for 0 is 5, while its declared default is 6.
    ''' </summary>
    Friend Property BreiteZimmerspalteProzent() As Integer
        Get
            Return mBreite
        End Get
        Set(ByVal value As Integer)
            mBreite = value
        End Set
    End Property
    Friend Property PfeilTypen() As Integer
        Get
            Return mPfeilTyp
        End Get
        Set(ByVal value As Integer)
            mPfeilTyp = value
        End Set
    End Property
    Friend Property ZimmerSortierung() As Integer
        Get
            Return mSortTyp
        End Get
        Set(ByVal value As Integer)
            mSortTyp = value
        End Set
    End Property
    Friend Property FeiertageAnzeigen() As Boolean
        Get
            Return mFeiertag
        End Get
        Set(ByVal value As Boolean)
            mFeiertag = value
        End Set
    End Property
    Friend Property WartelisteAnzeigen() As Boolean
        Get
            Return mWarteliste
        End Get
        Set(ByVal value As Boolean)
            mWarteliste = value
        End Set
    End Property
    Friend Property DoppelbelegungNurEineZeile() As Boolean
        Get
            Return mDoppel
        End Get
        Set(ByVal value As Boolean)
            mDoppel = value
        End Set
    End Property
    Friend Property MitBesteller() As Boolean
        Get
            Return mMitBesteller
        End Get
        Set(ByVal value As Boolean)
            mMitBesteller = value
        End Set
    End Property
    Friend Property HalbtagDarstellung() As Boolean
        Get
            Return mHalbTag
        End Get
        Set(ByVal value As Boolean)
            mHalbTag = value
        End Set
    End Property
    ''' <summary>
    ''' The booking-state properties map one to one onto the fields loaded from columns 12 to 26.
    ''' </summary>
    Friend Property ColReservierung() As Color
        Get
            Return cReserv
        End Get
        Set(ByVal value As Color)
            cReserv = value
        End Set
    End Property
    Friend Property FontColReservierung() As Color
        Get
            Return cfReserv
        End Get
        Set(ByVal value As Color)
            cfReserv = value
        End Set
    End Property
    Friend Property FontReservierung() As Font
        Get
            Return fReserv
        End Get
        Set(ByVal value As Font)
            fReserv = value
        End Set
    End Property
    ''' <summary>
    ''' The ImHaus properties are backed by the Angereist fields, which are loaded from the InHaus
    ''' columns 15 to 17.
    ''' </summary>
    Friend Property ColImHaus() As Color
        Get
            Return cAngereist
        End Get
        Set(ByVal value As Color)
            cAngereist = value
        End Set
    End Property
    Friend Property FontColImHaus() As Color
        Get
            Return cfAngereist
        End Get
        Set(ByVal value As Color)
            cfAngereist = value
        End Set
    End Property
    Friend Property FontImHaus() As Font
        Get
            Return fAngereist
        End Get
        Set(ByVal value As Font)
            fAngereist = value
        End Set
    End Property
    Friend Property ColAbgereist() As Color
        Get
            Return cAbgereist
        End Get
        Set(ByVal value As Color)
            cAbgereist = value
        End Set
    End Property
    Friend Property FontColAbgereist() As Color
        Get
            Return cfAbgereist
        End Get
        Set(ByVal value As Color)
            cfAbgereist = value
        End Set
    End Property
    Friend Property FontAbgereist() As Font
        Get
            Return fAbgereist
        End Get
        Set(ByVal value As Font)
            fAbgereist = value
        End Set
    End Property
    Friend Property ColNoShow() As Color
        Get
            Return cNoShow
        End Get
        Set(ByVal value As Color)
            cNoShow = value
        End Set
    End Property
    Friend Property FontColNoShow() As Color
        Get
            Return cfNoShow
        End Get
        Set(ByVal value As Color)
            cfNoShow = value
        End Set
    End Property
    ''' <summary>
    ''' FontNowShow is backed by fNoShow, which is loaded from column 23.
    ''' </summary>
    Friend Property FontNowShow() As Font
        Get
            Return fNoShow
        End Get
        Set(ByVal value As Font)
            fNoShow = value
        End Set
    End Property
    Friend Property ColOption() As Color
        Get
            Return cOption
        End Get
        Set(ByVal value As Color)
            cOption = value
        End Set
    End Property
    Friend Property FontColOption() As Color
        Get
            Return cfOption
        End Get
        Set(ByVal value As Color)
            cfOption = value
        End Set
    End Property
    Friend Property FontOption() As Font
        Get
            Return fOption
        End Get
        Set(ByVal value As Font)
            fOption = value
        End Set
    End Property
    Friend Property ColMatrix() As Color
        Get
            Return cBackMatrix
        End Get
        Set(ByVal value As Color)
            cBackMatrix = value
        End Set
    End Property
    Friend Property ColKalenderHeute() As Color
        Get
            Return cKalenderHeute
        End Get
        Set(ByVal value As Color)
            cKalenderHeute = value
        End Set
    End Property
    ''' <summary>
    ''' Returns a Color, the field fcKalenderWoEnd loaded from column 30.
    ''' </summary>
    Friend Property FontKalenderWochenendColos() As Color
        Get
            Return fcKalenderWoEnd
        End Get
        Set(ByVal value As Color)
            fcKalenderWoEnd = value
        End Set
    End Property
    Friend Property ColKalenderWochenend() As Color
        Get
            Return cKalenderWoEnd
        End Get
        Set(ByVal value As Color)
            cKalenderWoEnd = value
        End Set
    End Property
    Friend Property FontKalenderWochenend() As Font
        Get
            Return fKalenderWoEnd
        End Get
        Set(ByVal value As Font)
            fKalenderWoEnd = value
        End Set
    End Property
    Friend Property FontKalenderDatumColor() As Color
        Get
            Return fcKalenderDatum
        End Get
        Set(ByVal value As Color)
            fcKalenderDatum = value
        End Set
    End Property
    Friend Property ColKalenderDatum() As Color
        Get
            Return cKalenderDatum
        End Get
        Set(ByVal value As Color)
            cKalenderDatum = value
        End Set
    End Property
    Friend Property FontKalenderDatum() As Font
        Get
            Return fKalenderDatum
        End Get
        Set(ByVal value As Font)
            fKalenderDatum = value
        End Set
    End Property
    ''' <summary>
    ''' The room-text properties are backed by the Zimmer fields from columns 35 to 38.
    ''' </summary>
    Friend Property FontZimmerNormalcolor() As Color
        Get
            Return fcZimmerNormal
        End Get
        Set(ByVal value As Color)
            fcZimmerNormal = value
        End Set
    End Property
    Friend Property FontZimmerNormal() As Font
        Get
            Return fZimmerNormal
        End Get
        Set(ByVal value As Font)
            fZimmerNormal = value
        End Set
    End Property
    Friend Property FontZimmerDoppelbelegt() As Font
        Get
            Return fZimmerDoppel
        End Get
        Set(ByVal value As Font)
            fZimmerDoppel = value
        End Set
    End Property
    Friend Property FontZimmerDoppelbelegtColor() As Color
        Get
            Return fcZimmerDoppel
        End Get
        Set(ByVal value As Color)
            fcZimmerDoppel = value
        End Set
    End Property
    ''' <summary>
    ''' Backed by cZimmerSchnutzig, which is loaded from the SchmutzigColor column (39).
    ''' </summary>
    Friend Property ColZimmerSchmutzig() As Color
        Get
            Return cZimmerSchnutzig
        End Get
        Set(ByVal value As Color)
            cZimmerSchnutzig = value
        End Set
    End Property
    Friend Property ColZimmerHintergrund() As Color
        Get
            Return cZimmerHintergrund
        End Get
        Set(ByVal value As Color)
            cZimmerHintergrund = value
        End Set
    End Property
#End Region

#Region "Hintergrund"
    ''' <summary>
    ''' Loaded from column 9 along with the other switches, although it is grouped in this region.
    ''' </summary>
    Friend Property Vollbildmodus() As Boolean
        Get
            Return mVollbildmodus
        End Get
        Set(ByVal value As Boolean)
            mVollbildmodus = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the raw column 42 string. The setter applies no check.
    ''' </summary>
    Friend Property HintergrundRaster() As String
        Get
            Return mHintergrundRaster
        End Get
        Set(ByVal value As String)
            mHintergrundRaster = value
        End Set
    End Property
    Friend Property HintergrundZimmer() As String
        Get
            Return mHintergrundZimmer
        End Get
        Set(ByVal value As String)
            mHintergrundZimmer = value
        End Set
    End Property
#End Region

#Region "Tool-Bar"
    ''' <summary>
    ''' The toolbar properties expose columns 43 to 52. Only the load path applies any bounds.
    ''' </summary>
    Friend Property ForeColorTool() As Color
        Get
            Return cForeColorTool
        End Get
        Set(ByVal value As Color)
            cForeColorTool = value
        End Set
    End Property
    Friend Property BackColor1Tool() As Color
        Get
            Return cBackColor1Tool
        End Get
        Set(ByVal value As Color)
            cBackColor1Tool = value
        End Set
    End Property
    Friend Property BackColor2Tool() As Color
        Get
            Return cBackColor2Tool
        End Get
        Set(ByVal value As Color)
            cBackColor2Tool = value
        End Set
    End Property
    Friend Property FramColor1Tool() As Color
        Get
            Return cFramColor1Tool
        End Get
        Set(ByVal value As Color)
            cFramColor1Tool = value
        End Set
    End Property
    Friend Property FramColor2Tool() As Color
        Get
            Return cFramColor2Tool
        End Get
        Set(ByVal value As Color)
            cFramColor2Tool = value
        End Set
    End Property
    Friend Property VerlaufToolBack() As Integer
        Get
            Return mVerlaufToolBack
        End Get
        Set(ByVal value As Integer)
            mVerlaufToolBack = value
        End Set
    End Property
    Friend Property VerlaufToolFrame() As Integer
        Get
            Return mVerlaufToolFrame
        End Get
        Set(ByVal value As Integer)
            mVerlaufToolFrame = value
        End Set
    End Property
    ''' <summary>
    ''' LadeAusDB clamps this to 2..30, but this setter stores any value.
    ''' </summary>
    Friend Property Menubreite() As Integer
        Get
            Return mMenubreite
        End Get
        Set(ByVal value As Integer)
            mMenubreite = value
        End Set
    End Property
    ''' <summary>
    ''' LadeAusDB clamps this to 1..10, but this setter stores any value.
    ''' </summary>
    Friend Property Abstand() As Integer
        Get
            Return mAbstand
        End Get
        Set(ByVal value As Integer)
            mAbstand = value
        End Set
    End Property
    ''' <summary>
    ''' Has no bounds either when loaded or when set.
    ''' </summary>
    Friend Property RadiusHintergrund() As Integer
        Get
            Return mRadiusHintergrund
        End Get
        Set(ByVal value As Integer)
            mRadiusHintergrund = value
        End Set
    End Property
#End Region

#Region "Ebene 0"
    ''' <summary>
    ''' The Ebene0 properties expose the fields from columns 53 to 61 without any checks.
    ''' </summary>
    Friend Property ForeColorEbene0() As Color
        Get
            Return cForeColorEbene0
        End Get
        Set(ByVal value As Color)
            cForeColorEbene0 = value
        End Set
    End Property
    Friend Property BackColor1Ebene0() As Color
        Get
            Return cBackColor1Ebene0
        End Get
        Set(ByVal value As Color)
            cBackColor1Ebene0 = value
        End Set
    End Property
    Friend Property BackColor2Ebene0() As Color
        Get
            Return cBackColor2Ebene0
        End Get
        Set(ByVal value As Color)
            cBackColor2Ebene0 = value
        End Set
    End Property
    Friend Property FramColor1Ebene0() As Color
        Get
            Return cFramColor1Ebene0
        End Get
        Set(ByVal value As Color)
            cFramColor1Ebene0 = value
        End Set
    End Property
    Friend Property FramColor2Ebene0() As Color
        Get
            Return cFramColor2Ebene0
        End Get
        Set(ByVal value As Color)
            cFramColor2Ebene0 = value
        End Set
    End Property
    Friend Property VerlaufEbene0Back() As Integer
        Get
            Return mVerlaufEbene0Back
        End Get
        Set(ByVal value As Integer)
            mVerlaufEbene0Back = value
        End Set
    End Property
    Friend Property VerlaufEbene0Frame() As Integer
        Get
            Return mVerlaufEbene0Frame
        End Get
        Set(ByVal value As Integer)
            mVerlaufEbene0Frame = value
        End Set
    End Property
    ''' <summary>
    ''' Read through GetBool from column 60. The declared default is True.
    ''' </summary>
    Friend Property Ebene0Rundbuttons() As Boolean
        Get
            Return mEbene0Rundbuttons
        End Get
        Set(ByVal value As Boolean)
            mEbene0Rundbuttons = value
        End Set
    End Property
    ''' <summary>
    ''' Has no bounds when loaded from column 61 or when set here.
    ''' </summary>
    Friend Property Ebene0Radius() As Integer
        Get
            Return mEbene0Radius
        End Get
        Set(ByVal value As Integer)
            mEbene0Radius = value
        End Set
    End Property
#End Region

#Region "Ebene 1"
    ''' <summary>
    ''' The Ebene1 properties expose the fields from columns 62 to 70, mirroring Ebene0.
    ''' </summary>
    Friend Property ForeColorEbene1() As Color
        Get
            Return cForeColorEbene1
        End Get
        Set(ByVal value As Color)
            cForeColorEbene1 = value
        End Set
    End Property
    Friend Property BackColor1Ebene1() As Color
        Get
            Return cBackColor1Ebene1
        End Get
        Set(ByVal value As Color)
            cBackColor1Ebene1 = value
        End Set
    End Property
    Friend Property BackColor2Ebene1() As Color
        Get
            Return cBackColor2Ebene1
        End Get
        Set(ByVal value As Color)
            cBackColor2Ebene1 = value
        End Set
    End Property
    Friend Property FramColor1Ebene1() As Color
        Get
            Return cFramColor1Ebene1
        End Get
        Set(ByVal value As Color)
            cFramColor1Ebene1 = value
        End Set
    End Property
    Friend Property FramColor2Ebene1() As Color
        Get
            Return cFramColor2Ebene1
        End Get
        Set(ByVal value As Color)
            cFramColor2Ebene1 = value
        End Set
    End Property
    Friend Property VerlaufEbene1Back() As Integer
        Get
            Return mVerlaufEbene1Back
        End Get
        Set(ByVal value As Integer)
            mVerlaufEbene1Back = value
        End Set
    End Property
    Friend Property VerlaufEbene1Frame() As Integer
        Get
            Return mVerlaufEbene1Frame
        End Get
        Set(ByVal value As Integer)
            mVerlaufEbene1Frame = value
        End Set
    End Property
    ''' <summary>
    ''' Read through GetBool from column 69. The declared default is False.
    ''' </summary>
    Friend Property Ebene1Rundbuttons() As Boolean
        Get
            Return mEbene1Rundbuttons
        End Get
        Set(ByVal value As Boolean)
            mEbene1Rundbuttons = value
        End Set
    End Property
    ''' <summary>
    ''' Has no bounds when loaded from column 70. The declared default of 12 applies only when no
    ''' row is loaded.
    ''' </summary>
    Friend Property Ebene1Radius() As Integer
        Get
            Return mEbene1Radius
        End Get
        Set(ByVal value As Integer)
            mEbene1Radius = value
        End Set
    End Property
    ''' <summary>
    ''' LadeAusDB raises a loaded value below 10 to 10. This setter accepts any value, including
    ''' values below 10.
    ''' </summary>
    Friend Property HochEbene0() As Integer
        Get
            Return mHochEbene0
        End Get
        Set(ByVal value As Integer)
            mHochEbene0 = value
        End Set
    End Property
    ''' <summary>
    ''' Same as HochEbene0: the minimum of 10 applies only when reading column 72.
    ''' </summary>
    Friend Property HochEbene1() As Integer
        Get
            Return mHochEbene1
        End Get
        Set(ByVal value As Integer)
            mHochEbene1 = value
        End Set
    End Property
#End Region

End Class
