''' <summary>
''' Holds one named set of display settings (counts, flags, colors, fonts, sizes and radii) and
''' stores it as a single row of the BLPConfig table, using the name as the row ID. A constructor
''' fixes the name, with DEFAULT when none is given, and then calls LadeAusDB right away. The field
''' initializers therefore act as defaults that a stored row overwrites. Callers read and change the
''' values through plain properties and then call Save, which goes through SchreibeInDB to either
''' update the existing row or insert a new one. GetLayouts, IsExistLayoutName and KillLayout work
''' on the table by name and never touch this instance's fields.
''' </summary>
Public Class clsLayout

    ''' <summary>
    ''' Every Font field below starts out pointing at this same Font object, so they share it until
    ''' LadeAusDB or a setter assigns a different font.
    ''' </summary>
    Private DevFont As Font = Fl.CreateFontsyle("Microsoft Sans Serif;8;0")

    ''' <summary>
    ''' These are the defaults kept when no row is loaded. LadeAusDB has its own fallbacks for a
    ''' stored zero (15, 15, 1 and 5), and for mAnzZim, mAnzTagVor and mBreite those differ from the
    ''' values here.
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
    ''' Colors go to the table as their ToArgb integer and come back through
    ''' Color.FromArgb(Integer), so the alpha channel survives the round trip. These initializers
    ''' use the same integer form.
    ''' </summary>
    Private cReserv As Color = Color.FromArgb(-16711936)
    Private cAngereist As Color = Color.Red
    Private cAbgereist As Color = Color.Gray
    Private cNoShow As Color = Color.Yellow
    Private cOption As Color = Color.FromArgb(-8323073)
    Private cBackMatrix As Color = Color.FromArgb(-1315861)


    ''' <summary>
    ''' Each of these fonts is written as the text that MachFontstring returns and is rebuilt by
    ''' passing that text to CreateFontsyle in LadeAusDB.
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

    Private cKalenderHeute As Color = Color.LightSkyBlue
    Private fcKalenderWoEnd As Color = Color.Red
    Private fcKalenderDatum As Color = Color.Black
    Private cKalenderWoEnd As Color = Color.LightYellow
    Private cKalenderDatum As Color = Color.FromArgb(-1315861)

    Private fKalenderDatum As Font = DevFont
    Private fKalenderWoEnd As Font = DevFont

    Private fZimmerNormal As Font = DevFont
    Private fcZimmerNormal As Color = Color.Black

    Private fZimmerDoppel As Font = DevFont
    Private fcZimmerDoppel As Color = Color.Red

    ''' <summary>
    ''' The field name is spelled cZimmerSchnutzig, but it is saved to and loaded from the
    ''' SchmutzigColor column and exposed as ColZimmerSchmutzig.
    ''' </summary>
    Private cZimmerSchnutzig As Color = Color.DarkGray
    Private cZimmerHintergrund As Color = Color.FromArgb(-1315861)

    ''' <summary>
    ''' This is also the row key. The lookup, UPDATE, INSERT and SELECT in this class all match
    ''' BLPConfig.ID against it, and the parameterless constructor leaves it at DEFAULT before
    ''' loading.
    ''' </summary>
    Private mZimmerSpiegelName As String = "DEFAULT"
    ''' <summary>
    ''' These two strings are written and read back unchanged through {$} placeholders, and no check
    ''' is made on their content.
    ''' </summary>
    Private mHintergrundZimmer As String = ""
    Private mHintergrundRaster As String = ""

    Private cForeColorTool As Color = Color.Black
    Private cBackColor1Tool As Color = Color.LightSkyBlue
    Private cBackColor2Tool As Color = Color.LightSkyBlue
    Private cFramColor1Tool As Color = Color.LightSkyBlue
    Private cFramColor2Tool As Color = Color.LightSkyBlue

    ''' <summary>
    ''' The Verlauf values are stored and loaded as plain integers, with no range check in either
    ''' direction.
    ''' </summary>
    Private mVerlaufToolBack As Integer = 0
    Private mVerlaufToolFrame As Integer = 0

    ''' <summary>
    ''' Both defaults lie inside the ranges LadeAusDB clamps to on load: 2 to 30 for mMenubreite and
    ''' 1 to 10 for mAbstand.
    ''' </summary>
    Private mMenubreite As Integer = 8
    Private mAbstand As Integer = 3

    Private mRadiusHintergrund As Integer = 20

    Private cForeColorEbene0 As Color = Color.LightSkyBlue
    Private cBackColor1Ebene0 As Color = Color.LightSkyBlue
    Private cBackColor2Ebene0 As Color = Color.LightSkyBlue
    Private cFramColor1Ebene0 As Color = Color.LightSkyBlue
    Private cFramColor2Ebene0 As Color = Color.LightSkyBlue

    Private mVerlaufEbene0Back As Integer = 0
    Private mVerlaufEbene0Frame As Integer = 0
    ''' <summary>
    ''' Level 0 and level 1 keep the same set of fields. Only their defaults differ (round buttons
    ''' on and radius 0 here, off and 12 for level 1), and LadeAusDB reads them in matching blocks.
    ''' </summary>
    Private mEbene0Rundbuttons As Boolean = True
    Private mEbene0Radius As Integer = 0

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
    ''' Both heights start above the minimum of 10 that LadeAusDB enforces when it reads them back.
    ''' </summary>
    Private mHochEbene0 As Integer = 35
    Private mHochEbene1 As Integer = 28

    Private mIcons As Integer = 0

    ''' <summary>
    ''' The name has to be assigned before LadeAusDB runs, because the SELECT looks the row up by
    ''' mZimmerSpiegelName. If no row has that name, the fields keep their defaults and the instance
    ''' still carries the new name, so a later Save() inserts a row for it.
    ''' </summary>
    Friend Sub New(ByVal ZimmerspiegelName As String)

        mZimmerSpiegelName = ZimmerspiegelName
        Me.LadeAusDB()

    End Sub

    ''' <summary>
    ''' The layout loaded here is the one named DEFAULT, taken from the initializer of
    ''' mZimmerSpiegelName.
    ''' </summary>
    Friend Sub New()

        Me.LadeAusDB()

    End Sub

    ''' <summary>
    ''' A non-empty name switches this instance to that key before writing. This works like a
    ''' save-as: the old row stays, and an existing row with the new name is overwritten through
    ''' UPDATE. An empty name keeps the current key.
    ''' </summary>
    Friend Sub Save(ByVal ZimmerSpiegelName As String)

        If Not ZimmerSpiegelName = "" Then mZimmerSpiegelName = ZimmerSpiegelName
        Me.SchreibeInDB()

    End Sub

    ''' <summary>
    ''' This writes under the name chosen at construction or by the last Save(name).
    ''' </summary>
    Friend Sub Save()

        Me.SchreibeInDB()

    End Sub

    ''' <summary>
    ''' The name is read-only here. Only the constructors and Save(name) change it.
    ''' </summary>
    Public ReadOnly Property ZimmerspiegelName() As String
        Get
            Return mZimmerSpiegelName
        End Get
    End Property


    ''' <summary>
    ''' Writes every field to the row whose ID is mZimmerSpiegelName. It first looks the row up to
    ''' choose between UPDATE and INSERT, then fills the chosen template with one shared argument
    ''' list and runs it. Both templates end with the ID placeholder for that reason.
    ''' </summary>
    Private Sub SchreibeInDB()

        Dim SQL As String
        Dim ID As String = ""

        ' This is the existence check. Its result is used only to pick which template to use, and
        ' the row is not read here.
        SQL = Fl.ImplantSQL("SELECT ID FROM BLPConfig WHERE ID = {$};", mZimmerSpiegelName)
        ID = Con.ExecuteSCString(SQL)

        ' If the lookup returned an ID, the row is updated in place. Otherwise a new row is
        ' inserted with the name as its ID.
        If Not Fl.IsLeerStr(ID) Then
            ' The placeholders follow the column types: {#} for integers and ToArgb colors, {!}
            ' for booleans and {$} for font strings, paths and the ID. Their order must match the
            ' argument list passed further down.
            SQL = "UPDATE BLPConfig SET AnzTag={#}, AnzZimmer={#}, TagVor={#}, Breite={#}, Feiertag={!}, Warteliste={!}, Doppelbelegung={!}, Besteller={!}, HalbTag={!}, Vollbildmodus={!}, Pfeile={#}, ResColor={#}, InHausColor={#}, AbgereistColor={#}, NoShowColor={#}, OptionColor={#}, MatrixBackColor={#}, ResFont={$}, InHausFont={$}, AbgereistFont={$}, NoShowFont={$}, OptionFont={$}, ResFontColor={#}, InHausFontColor={#}, AbgereistFontColor={#}, NoShowFontColor={#}, OptionFontColor={#}, HeuteColor={#}, WoEndColor={#}, WoEndFontColor={#}, WoEndFont={$}, DatumColor={#}, DatumFontColor={#}, DatumFont={$}, Sortierung={#}, NormalFont={$}, NormalFontColor={#}, DoppeltFont={$}, DoppeltFontColor={#}, SchmutzigColor={#}, ZimmerBackColor={#}, HintergrundZimmer={$}, HintergrundRaster={$},ForeColorTool={#},BackColor1Tool={#},BackColor2Tool={#},FramColor1Tool={#},FramColor2Tool={#},VerlaufToolBack={#}, VerlaufToolFrame={#},Menubreite={#},Abstand={#},RadiusHintergrund={#}, ForeColorEbene0={#},BackColor1Ebene0={#},BackColor2Ebene0={#},FramColor1Ebene0={#},FramColor2Ebene0={#},VerlaufEbene0Back={#},VerlaufEbene0Frame={#},Ebene0Rundbuttons={!},Ebene0Radius={#}, ForeColorEbene1={#},BackColor1Ebene1={#},BackColor2Ebene1={#},FramColor1Ebene1={#},FramColor2Ebene1={#},VerlaufEbene1Back={#},VerlaufEbene1Frame={#},Ebene1Rundbuttons={!},Ebene1Radius={#},HochEbene0={#},HochEbene1={#},Icons={#} WHERE ID = {$};"
        Else
            ' The column list follows the same order as the UPDATE's SET list and puts ID last, so
            ' both templates take the same arguments in the same positions. A new column has to go
            ' into both templates and the argument list at the same position.
            SQL = "INSERT INTO BLPConfig (AnzTag, AnzZimmer, TagVor, Breite, Feiertag, Warteliste, Doppelbelegung, Besteller, HalbTag, Vollbildmodus, Pfeile, ResColor, InHausColor, AbgereistColor, NoShowColor, OptionColor, MatrixBackColor, ResFont, InHausFont, AbgereistFont, NoShowFont, OptionFont, ResFontColor, InHausFontColor, AbgereistFontColor, NoShowFontColor, OptionFontColor, HeuteColor, WoEndColor, WoEndFontColor, WoEndFont, DatumColor, DatumFontColor, DatumFont, Sortierung, NormalFont, NormalFontColor, DoppeltFont, DoppeltFontColor, SchmutzigColor, ZimmerBackColor, HintergrundZimmer,HintergrundRaster,ForeColorTool,BackColor1Tool,BackColor2Tool,FramColor1Tool,FramColor2Tool,VerlaufToolBack,VerlaufToolFrame,Menubreite,Abstand,RadiusHintergrund, ForeColorEbene0,BackColor1Ebene0,BackColor2Ebene0,FramColor1Ebene0,FramColor2Ebene0,VerlaufEbene0Back,VerlaufEbene0Frame,Ebene0Rundbuttons,Ebene0Radius, ForeColorEbene1,BackColor1Ebene1,BackColor2Ebene1,FramColor1Ebene1,FramColor2Ebene1,VerlaufEbene1Back,VerlaufEbene1Frame,Ebene1Rundbuttons,Ebene1Radius,HochEbene0,HochEbene1,Icons, ID) VALUES ({#},{#},{#},{#}, {!},{!},{!},{!},{!},{!},{#}, {#},{#},{#},{#},{#},{#}, {$},{$},{$},{$},{$}, {#},{#},{#},{#},{#}, {#},{#},{#},{$},{#},{#},{$}, {#},{$},{#},{$},{#},{#},{#},{$},{$},{#},{#},{#},{#},{#},{#},{#},{#},{#},{#}, {#},{#},{#},{#},{#},{#},{#},{!},{#}, {#},{#},{#},{#},{#},{#},{#},{!},{#},{#},{#},{#}, {$});"

        End If

        With Fl
            ' These arguments line up one-to-one with the placeholders in either template,
            ' finishing with mZimmerSpiegelName for the ID. Colors are passed as ToArgb integers
            ' and fonts as MachFontstring text, which are the forms LadeAusDB turns back into
            ' Color and Font.
            SQL = .ImplantSQL(SQL, mAnzTag, mAnzZim, mAnzTagVor, mBreite, mFeiertag, mWarteliste, mDoppel, mMitBesteller, mHalbTag, mVollbildmodus, mPfeilTyp, cReserv.ToArgb, cAngereist.ToArgb, cAbgereist.ToArgb, cNoShow.ToArgb, cOption.ToArgb, cBackMatrix.ToArgb, .MachFontstring(fReserv), .MachFontstring(fAngereist), .MachFontstring(fAbgereist), .MachFontstring(fNoShow), .MachFontstring(fOption), cfReserv.ToArgb, cfAngereist.ToArgb, cfAbgereist.ToArgb, cfNoShow.ToArgb, cfOption.ToArgb, cKalenderHeute.ToArgb, cKalenderWoEnd.ToArgb, fcKalenderWoEnd.ToArgb, .MachFontstring(fKalenderWoEnd), cKalenderDatum.ToArgb, fcKalenderDatum.ToArgb, .MachFontstring(fKalenderDatum), mSortTyp, .MachFontstring(fZimmerNormal), fcZimmerNormal.ToArgb, .MachFontstring(fZimmerDoppel), fcZimmerDoppel.ToArgb, cZimmerSchnutzig.ToArgb, cZimmerHintergrund.ToArgb, mHintergrundZimmer, mHintergrundRaster, cForeColorTool.ToArgb, cBackColor1Tool.ToArgb, cBackColor2Tool.ToArgb, cFramColor1Tool.ToArgb, cFramColor2Tool.ToArgb, mVerlaufToolBack, mVerlaufToolFrame, mMenubreite, mAbstand, mRadiusHintergrund, cForeColorEbene0.ToArgb, cBackColor1Ebene0.ToArgb, cBackColor2Ebene0.ToArgb, cFramColor1Ebene0.ToArgb, cFramColor2Ebene0.ToArgb, mVerlaufEbene0Back, mVerlaufEbene0Frame, mEbene0Rundbuttons, mEbene0Radius, cForeColorEbene1.ToArgb, cBackColor1Ebene1.ToArgb, cBackColor2Ebene1.ToArgb, cFramColor1Ebene1.ToArgb, cFramColor2Ebene1.ToArgb, mVerlaufEbene1Back, mVerlaufEbene1Frame, mEbene1Rundbuttons, mEbene1Radius, mHochEbene0, mHochEbene1, mIcons, mZimmerSpiegelName)
        End With

        ' Execution happens once, after the template and values are combined. Nothing here checks
        ' how many rows the UPDATE or INSERT affected.
        Con.ExecuteNQ(SQL)

    End Sub

    ''' <summary>
    ''' Reads the row named mZimmerSpiegelName and replaces the fields with its values. Along the
    ''' way it applies fallbacks for stored zeros, clamps a few sizes, and replaces the exact opaque
    ''' white and opaque black fore colors with nearby values.
    ''' </summary>
    Private Sub LadeAusDB()

        Dim SQL As String
        ' The reader indices below follow this list, not the column order of the write templates.
        ' For example, Sortierung is index 11 here but comes after DatumFont when writing. A new
        ' column is added by appending it here and reading it at index 74.
        Dim Felder As String = "AnzTag,AnzZimmer,TagVor,Breite,Feiertag,Warteliste,Doppelbelegung,Besteller,Halbtag,Vollbildmodus,Pfeile,Sortierung,ResColor,ResFontColor,ResFont,InHausColor,InHausFontColor,InHausFont,AbgereistColor,AbgereistFontColor,AbgereistFont,NoShowColor,NoShowFontColor,NoShowFont,OptionColor,OptionFontColor,OptionFont,MatrixBackColor,HeuteColor,WoEndColor,WoEndFontColor,WoEndFont,DatumColor,DatumFontColor,DatumFont,NormalFont,NormalFontColor,DoppeltFont,DoppeltFontColor,SchmutzigColor,ZimmerBackColor, HintergrundZimmer, HintergrundRaster,ForeColorTool,BackColor1Tool,BackColor2Tool,FramColor1Tool,FramColor2Tool,VerlaufToolBack,VerlaufToolFrame,Menubreite,Abstand,RadiusHintergrund, ForeColorEbene0,BackColor1Ebene0,BackColor2Ebene0,FramColor1Ebene0,FramColor2Ebene0,VerlaufEbene0Back,VerlaufEbene0Frame,Ebene0Rundbuttons,Ebene0Radius, ForeColorEbene1,BackColor1Ebene1,BackColor2Ebene1,FramColor1Ebene1,FramColor2Ebene1,VerlaufEbene1Back,VerlaufEbene1Frame,Ebene1Rundbuttons,Ebene1Radius,HochEbene0,HochEbene1,Icons"

        SQL = Fl.ImplantSQL("SELECT " & Felder & " FROM BLPConfig WHERE ID = {$};", mZimmerSpiegelName)

        ' The reader is closed by Con.ReaderClos once the loop has finished.
        Dim rd As OleDb.OleDbDataReader = Con.ReaderRead(SQL)


        ' If no row matches, the loop body never runs and every field keeps its initializer value.
        ' If more than one row matched, the fields would end up with the values from the last row.
        While rd.Read()
            With Fl
                mAnzTag = .GetInt(0, rd)
                ' A stored 0 counts as unset. For example, AnzTag = 0 loads as 15 and AnzZimmer =
                ' 0 also loads as 15, not as the initializer's 20.
                If mAnzTag = 0 Then mAnzTag = 15

                mAnzZim = .GetInt(1, rd)
                If mAnzZim = 0 Then mAnzZim = 15

                mAnzTagVor = .GetInt(2, rd)
                If mAnzTagVor = 0 Then mAnzTagVor = 1

                mBreite = .GetInt(3, rd)
                If mBreite = 0 Then mBreite = 5

                ' The boolean settings are assigned straight from the row with no fallback, so a
                ' stored false overrides a true default such as mDoppel.
                mFeiertag = .GetBool(4, rd)

                mWarteliste = .GetBool(5, rd)

                mDoppel = .GetBool(6, rd)

                mMitBesteller = .GetBool(7, rd)

                mHalbTag = .GetBool(8, rd)

                mVollbildmodus = .GetBool(9, rd)

                mPfeilTyp = .GetInt(10, rd)

                mSortTyp = .GetInt(11, rd)

                ' Each booking status is read as three columns: background color, font color, then
                ' font text. Those are indices 12 to 26 for the reserved, arrived, departed,
                ' no-show and option colors.
                cReserv = Color.FromArgb(.GetInt(12, rd))
                cfReserv = Color.FromArgb(.GetInt(13, rd))
                fReserv = .CreateFontsyle(.GetString(14, rd))

                cAngereist = Color.FromArgb(.GetInt(15, rd))
                cfAngereist = Color.FromArgb(.GetInt(16, rd))
                fAngereist = .CreateFontsyle(.GetString(17, rd))

                cAbgereist = Color.FromArgb(.GetInt(18, rd))
                cfAbgereist = Color.FromArgb(.GetInt(19, rd))
                fAbgereist = .CreateFontsyle(.GetString(20, rd))

                cNoShow = Color.FromArgb(.GetInt(21, rd))
                cfNoShow = Color.FromArgb(.GetInt(22, rd))
                fNoShow = .CreateFontsyle(.GetString(23, rd))

                cOption = Color.FromArgb(.GetInt(24, rd))
                cfOption = Color.FromArgb(.GetInt(25, rd))
                fOption = .CreateFontsyle(.GetString(26, rd))

                cBackMatrix = Color.FromArgb(.GetInt(27, rd))

                cKalenderHeute = Color.FromArgb(.GetInt(28, rd))
                cKalenderWoEnd = Color.FromArgb(.GetInt(29, rd))
                fcKalenderWoEnd = Color.FromArgb(.GetInt(30, rd))
                fKalenderWoEnd = .CreateFontsyle(.GetString(31, rd))

                cKalenderDatum = Color.FromArgb(.GetInt(32, rd))
                fcKalenderDatum = Color.FromArgb(.GetInt(33, rd))
                fKalenderDatum = .CreateFontsyle(.GetString(34, rd))

                ' The font comes before its color here (35 then 36), which is the opposite of the
                ' status blocks above. That matches the order of NormalFont and NormalFontColor in
                ' Felder.
                fZimmerNormal = .CreateFontsyle(.GetString(35, rd))
                fcZimmerNormal = Color.FromArgb(.GetInt(36, rd))

                fZimmerDoppel = .CreateFontsyle(.GetString(37, rd))
                fcZimmerDoppel = Color.FromArgb(.GetInt(38, rd))

                cZimmerSchnutzig = Color.FromArgb(.GetInt(39, rd))
                cZimmerHintergrund = Color.FromArgb(.GetInt(40, rd))

                mHintergrundZimmer = .GetString(41, rd)

                mHintergrundRaster = .GetString(42, rd)

                cForeColorTool = Color.FromArgb(.GetInt(43, rd))
                ' Opaque white (ToArgb -1) is replaced by 254,254,254,254 and opaque black by
                ' 255,1,1,1. As a result, a loaded tool fore color is never exactly either of
                ' those two values. The same substitution runs for the level 0 and level 1 fore
                ' colors.
                If cForeColorTool = Color.FromArgb(255, 255, 255, 255) Then
                    cForeColorTool = Color.FromArgb(254, 254, 254, 254)
                ElseIf cForeColorTool = Color.FromArgb(255, 0, 0, 0) Then
                    cForeColorTool = Color.FromArgb(255, 1, 1, 1)
                End If

                cBackColor1Tool = Color.FromArgb(.GetInt(44, rd))
                cBackColor2Tool = Color.FromArgb(.GetInt(45, rd))
                cFramColor1Tool = Color.FromArgb(.GetInt(46, rd))
                cFramColor2Tool = Color.FromArgb(.GetInt(47, rd))
                mVerlaufToolBack = .GetInt(48, rd)
                mVerlaufToolFrame = .GetInt(49, rd)
                mMenubreite = .GetInt(50, rd)
                ' This clamps to 2 to 30. A stored 0 becomes 2 and a stored 45 becomes 30. Abstand
                ' is then held to 1 to 10 the same way.
                If mMenubreite < 2 Then mMenubreite = 2
                If mMenubreite > 30 Then mMenubreite = 30
                mAbstand = .GetInt(51, rd)
                If mAbstand < 1 Then mAbstand = 1
                If mAbstand > 10 Then mAbstand = 10
                ' The background radius is taken as stored, with no lower or upper bound.
                mRadiusHintergrund = .GetInt(52, rd)

                ' This is the same white and black substitution as for the tool fore color, here
                ' for level 0.
                cForeColorEbene0 = Color.FromArgb(.GetInt(53, rd))
                If cForeColorEbene0 = Color.FromArgb(255, 255, 255, 255) Then
                    cForeColorEbene0 = Color.FromArgb(254, 254, 254, 254)
                ElseIf cForeColorEbene0 = Color.FromArgb(255, 0, 0, 0) Then
                    cForeColorEbene0 = Color.FromArgb(255, 1, 1, 1)
                End If

                cBackColor1Ebene0 = Color.FromArgb(.GetInt(54, rd))
                cBackColor2Ebene0 = Color.FromArgb(.GetInt(55, rd))
                cFramColor1Ebene0 = Color.FromArgb(.GetInt(56, rd))
                cFramColor2Ebene0 = Color.FromArgb(.GetInt(57, rd))
                mVerlaufEbene0Back = .GetInt(58, rd)
                mVerlaufEbene0Frame = .GetInt(59, rd)
                ' The level 0 button flag and radius are taken as stored. A zero radius from the
                ' table stays zero.
                mEbene0Rundbuttons = .GetBool(60, rd)
                mEbene0Radius = .GetInt(61, rd)

                ' This is the same white and black substitution again, for level 1.
                cForeColorEbene1 = Color.FromArgb(.GetInt(62, rd))
                If cForeColorEbene1 = Color.FromArgb(255, 255, 255, 255) Then
                    cForeColorEbene1 = Color.FromArgb(254, 254, 254, 254)
                ElseIf cForeColorEbene1 = Color.FromArgb(255, 0, 0, 0) Then
                    cForeColorEbene1 = Color.FromArgb(255, 1, 1, 1)
                End If

                cBackColor1Ebene1 = Color.FromArgb(.GetInt(63, rd))
                cBackColor2Ebene1 = Color.FromArgb(.GetInt(64, rd))
                cFramColor1Ebene1 = Color.FromArgb(.GetInt(65, rd))
                cFramColor2Ebene1 = Color.FromArgb(.GetInt(66, rd))
                mVerlaufEbene1Back = .GetInt(67, rd)
                mVerlaufEbene1Frame = .GetInt(68, rd)
                mEbene1Rundbuttons = .GetBool(69, rd)
                mEbene1Radius = .GetInt(70, rd)
                mHochEbene0 = .GetInt(71, rd)
                ' Both heights have a floor of 10 and no upper limit, so a stored 0 loads as 10
                ' and a stored 60 loads unchanged.
                If mHochEbene0 < 10 Then mHochEbene0 = 10
                mHochEbene1 = .GetInt(72, rd)
                If mHochEbene1 < 10 Then mHochEbene1 = 10
                mIcons = .GetInt(73, rd)
            End With
        End While
        ' The reader is released only after every row has been read.
        Con.ReaderClos(rd)

    End Sub

    ''' <summary>
    ''' Returns every ID in BLPConfig in the order the query yields them, since the SQL has no ORDER
    ''' BY. An empty table gives an empty list.
    ''' </summary>
    Friend Function GetLayouts() As ArrayList

        Dim SQL As String
        Dim Layoutnamen As New ArrayList

        SQL = "SELECT ID FROM BLPConfig;"

        Dim rd As OleDb.OleDbDataReader = Con.ReaderRead(SQL)

        While rd.Read()
            Layoutnamen.Add(Fl.GetString(0, rd))
        End While

        Con.ReaderClos(rd)

        Return Layoutnamen

    End Function

    ''' <summary>
    ''' Removes the row with the given name only. The fields of this instance, and its name, stay as
    ''' they are. If this instance is saved afterwards, the lookup finds no row and it is inserted
    ''' again.
    ''' </summary>
    Friend Sub KillLayout(ByVal Layoutname As String)

        Dim SQL As String = "DELETE FROM BLPConfig WHERE ID={$};"
        SQL = Fl.ImplantSQL(SQL, Layoutname)
        Con.ExecuteNQ(SQL)

    End Sub

    ''' <summary>
    ''' Returns False when the scalar lookup for the given ID yields an empty string, and True for
    ''' anything else.
    ''' </summary>
    Friend Function IsExistLayoutName(ByVal Layoutname As String) As Boolean

        Dim SQL As String = "SELECT ID FROM BLPConfig WHERE ID={$};"
        SQL = Fl.ImplantSQL(SQL, Layoutname)

        If Con.ExecuteSCString(SQL) = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' None of these setters validate their input. The load-time fallbacks (0 becomes 15, 1 or 5)
    ''' apply only when a row is read back, so a 0 set here is saved as 0.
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
    ''' This value is saved and loaded through the Breite column. On load, a stored 0 becomes 5.
    ''' </summary>
    Friend Property BreiteZimmerspalteProzent() As Integer
        Get
            Return mBreite
        End Get
        Set(ByVal value As Integer)
            mBreite = value
        End Set
    End Property

    ''' <summary>
    ''' Saved as Pfeile and loaded from index 10 without a fallback, so 0 is kept.
    ''' </summary>
    Friend Property PfeilTypen() As Integer
        Get
            Return mPfeilTyp
        End Get
        Set(ByVal value As Integer)
            mPfeilTyp = value
        End Set
    End Property
    ''' <summary>
    ''' Saved as Sortierung, which is read from index 11 even though it comes later in the write
    ''' templates.
    ''' </summary>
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
    ''' This is the font for the no-show status. Its getter and setter use fNoShow despite the
    ''' spelling of the property name.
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
    ''' This is the weekend font color (fcKalenderWoEnd), saved as WoEndFontColor. It is separate
    ''' from ColKalenderWochenend, which maps to WoEndColor.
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
    ''' <summary>
    ''' This is the date font color (fcKalenderDatum), saved as DatumFontColor. ColKalenderDatum,
    ''' which follows it, maps to DatumColor.
    ''' </summary>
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
    ''' This property is backed by cZimmerSchnutzig and saved to the SchmutzigColor column.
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
            Return Me.cZimmerHintergrund
        End Get
        Set(ByVal value As Color)
            cZimmerHintergrund = value
        End Set
    End Property

    ''' <summary>
    ''' The setter changes only the field. The new value reaches the table only when Save is called.
    ''' </summary>
    Friend Property Vollbildmodus() As Boolean
        Get
            Return mVollbildmodus
        End Get
        Set(ByVal value As Boolean)
            mVollbildmodus = value
        End Set
    End Property

    Friend Property HintergrundRaster() As String
        Get
            Return Me.mHintergrundRaster
        End Get
        Set(ByVal value As String)
            mHintergrundRaster = value
        End Set
    End Property
    Friend Property HintergrundZimmer() As String
        Get
            Return Me.mHintergrundZimmer
        End Get
        Set(ByVal value As String)
            mHintergrundZimmer = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores opaque white or black unchanged. The substitution with 254,254,254,254 or
    ''' 255,1,1,1 happens only the next time LadeAusDB reads the value.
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
            Return Me.mVerlaufToolBack
        End Get
        Set(ByVal value As Integer)
            mVerlaufToolBack = value
        End Set
    End Property

    Friend Property VerlaufToolFrame() As Integer
        Get
            Return Me.mVerlaufToolFrame
        End Get
        Set(ByVal value As Integer)
            mVerlaufToolFrame = value
        End Set
    End Property

    ''' <summary>
    ''' A value outside 2 to 30 is stored and saved as given. It is brought back into that range
    ''' only when the layout is loaded again.
    ''' </summary>
    Friend Property Menubreite() As Integer
        Get
            Return Me.mMenubreite
        End Get
        Set(ByVal value As Integer)
            Me.mMenubreite = value
        End Set
    End Property
    ''' <summary>
    ''' This is kept unchecked here. LadeAusDB limits it to 1 to 10 on the next load.
    ''' </summary>
    Friend Property Abstand() As Integer
        Get
            Return Me.mAbstand
        End Get
        Set(ByVal value As Integer)
            Me.mAbstand = value
        End Set
    End Property
    Friend Property RadiusHintergrund() As Integer
        Get
            Return mRadiusHintergrund
        End Get
        Set(ByVal value As Integer)
            mRadiusHintergrund = value
        End Set
    End Property
    ''' <summary>
    ''' The setter does not apply the white and black substitution that LadeAusDB performs for this
    ''' color.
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
    Friend Property Ebene0Rundbuttons() As Boolean
        Get
            Return mEbene0Rundbuttons
        End Get
        Set(ByVal value As Boolean)
            mEbene0Rundbuttons = value
        End Set
    End Property
    Friend Property Ebene0Radius() As Integer
        Get
            Return mEbene0Radius
        End Get
        Set(ByVal value As Integer)
            mEbene0Radius = value
        End Set
    End Property
    ''' <summary>
    ''' Like the level 0 fore color, this value is substituted only on load, never when it is set.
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
    Friend Property Ebene1Rundbuttons() As Boolean
        Get
            Return mEbene1Rundbuttons
        End Get
        Set(ByVal value As Boolean)
            mEbene1Rundbuttons = value
        End Set
    End Property
    Friend Property Ebene1Radius() As Integer
        Get
            Return mEbene1Radius
        End Get
        Set(ByVal value As Integer)
            mEbene1Radius = value
        End Set
    End Property

    ''' <summary>
    ''' A height below 10 is kept and saved as given. On the next load it is raised to 10.
    ''' HochEbene1 follows the same rule.
    ''' </summary>
    Friend Property HochEbene0() As Integer
        Get
            Return Me.mHochEbene0
        End Get
        Set(ByVal value As Integer)
            Me.mHochEbene0 = value
        End Set
    End Property
    Friend Property HochEbene1() As Integer
        Get
            Return Me.mHochEbene1
        End Get
        Set(ByVal value As Integer)
            Me.mHochEbene1 = value
        End Set
    End Property

    ''' <summary>
    ''' Saved as Icons and loaded from the last index, 73, with no check, so any integer is kept.
    ''' </summary>
    Friend Property Icons() As Integer
        Get
            Return Me.mIcons
        End Get
        Set(ByVal value As Integer)
            Me.mIcons = value
        End Set
    End Property

End Class
