''' <summary>
''' Holds a layout profile: two background names, toolbar colours, gradient settings and sizes, plus
''' colours, button shape and height for two levels, Ebene0 and Ebene1. The values travel between
''' the BLPConfig table, the fields and the file LayoutPatch.dat. SavePatch first refreshes every
''' field from the table row whose ID is mZimmerSpiegelName, corrects out-of-range sizes, then
''' writes the whole object to the file as JSON. The shared LoadStatePatch rebuilds an instance from
''' that file and falls back to the field defaults. SchreibeInDB goes the other way and writes the
''' current field values into the same row, updating it or inserting it.
''' </summary>
<Serializable()> _
Public Class ClsLayoutPatch
    Private mHintergrundZimmer As String = ""        '  und das Hintergrundbild
    Private mHintergrundRaster As String = ""        '  und das Hintergrundbild

    ''' <summary>
    ''' Five toolbar colours, all defaulting to LightSkyBlue. In BLPConfig each is stored as the
    ''' integer from ToArgb and rebuilt with Color.FromArgb, so only the ARGB value survives the
    ''' round trip through the table.
    ''' </summary>
    Private cForeColorTool As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cBackColor1Tool As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cBackColor2Tool As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cFramColor1Tool As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cFramColor2Tool As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    '  Farben Toolbars
    Private mVerlaufToolBack As Integer = 0       '  Für die Flächen und Verläufe
    Private mVerlaufToolFrame As Integer = 0      '  Für die Flächen und Verläufe

    ''' <summary>
    ''' The default 8 is also the value LadeAusDB puts back when the stored width is below 2 or
    ''' above 30.
    ''' </summary>
    Private mMenubreite As Integer = 8            '  Breite eines Menubuttons
    '  + Platz für die Shadow
    Private mAbstand As Integer = 3               '  Duchsichtiger Abstand über und unten
    '  zwischen dem Totalrand und den Menübuttons
    Private mRadiusHintergrund As Integer = 20     '  Breite der Rundung der Dialoge

    '  Farben Toolbars
    Private cForeColorEbene0 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    ''' <summary>
    ''' The level 0 group has the same layout as the toolbar group: five colours, then a back and a
    ''' frame Verlauf integer. They are read from columns 12 to 18 in that order.
    ''' </summary>
    Private cBackColor1Ebene0 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cBackColor2Ebene0 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cFramColor1Ebene0 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cFramColor2Ebene0 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private mVerlaufEbene0Back As Integer = 0          '  Für die Flächen und Verläufe
    Private mVerlaufEbene0Frame As Integer = 0         '  Für die Flächen und Verläufe
    ''' <summary>
    ''' Level 0 defaults to round buttons with radius 0, and level 1 to non-round buttons with
    ''' radius 12. The flag and radius pairs come from columns 19 and 20, and 28 and 29.
    ''' </summary>
    Private mEbene0Rundbuttons As Boolean = True
    Private mEbene0Radius As Integer = 0
    '  Farben Toolbars
    Private cForeColorEbene1 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cBackColor1Ebene1 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cBackColor2Ebene1 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cFramColor1Ebene1 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private cFramColor2Ebene1 As System.Drawing.Color = System.Drawing.Color.LightSkyBlue
    Private mVerlaufEbene1Back As Integer = 0          '  Für die Flächen und Verläufe
    Private mVerlaufEbene1Frame As Integer = 0         '  Für die Flächen und Verläufe
    Private mEbene1Rundbuttons As Boolean = False
    Private mEbene1Radius As Integer = 12

    ''' <summary>
    ''' Row heights for the two levels. LadeAusDB turns any value below 10 into 22 but sets no upper
    ''' limit. The defaults 35 and 28 remain only while no table row has been read.
    ''' </summary>
    Private mHochEbene0 As Integer = 35
    Private mHochEbene1 As Integer = 28

    ''' <summary>
    ''' Key of the BLPConfig row used by LadeAusDB and SchreibeInDB. Nothing here changes it, so
    ''' both work on the row "DEFAULT". Because it is a field, it is also written into
    ''' LayoutPatch.dat.
    ''' </summary>
    Private mZimmerSpiegelName As String = "DEFAULT"

    '  Farben Toolbars


    Friend Property HintergrundRaster() As String
        Get
            Return mHintergrundRaster
        End Get

        Set(value As String)
            mHintergrundRaster = value
        End Set

    End Property


    ''' <summary>
    ''' These Friend properties only wrap their fields. The JSON file is keyed by the field names,
    ''' such as mHintergrundZimmer and cForeColorTool, not by these property names. Renaming a field
    ''' makes an existing file leave that value at its default. The table columns carry the property
    ''' names instead.
    ''' </summary>
    Friend Property HintergrundZimmer() As String
        Get
            Return mHintergrundZimmer
        End Get

        Set(ByVal Wert As String)
            mHintergrundZimmer = Wert
        End Set
    End Property
    '  Farben Toolbars


    Friend Property ForeColorTool() As System.Drawing.Color
        Get
            Return cForeColorTool
        End Get

        Set(ByVal value As System.Drawing.Color)
            cForeColorTool = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property BackColor1Tool() As System.Drawing.Color
        Get
            Return cBackColor1Tool
        End Get

        Set(ByVal value As System.Drawing.Color)
            cBackColor1Tool = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property BackColor2Tool() As System.Drawing.Color
        Get
            Return cBackColor2Tool
        End Get

        Set(ByVal value As System.Drawing.Color)
            cBackColor2Tool = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property FramColor1Tool() As System.Drawing.Color
        Get
            Return cFramColor1Tool
        End Get

        Set(ByVal value As System.Drawing.Color)
            cFramColor1Tool = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property FramColor2Tool() As System.Drawing.Color
        Get
            Return cFramColor2Tool
        End Get

        Set(ByVal value As System.Drawing.Color)
            cFramColor2Tool = value
        End Set
    End Property
    '  Farben Toolbars

    '  Für die Flächen und Verläufe
    Friend Property VerlaufToolBack() As Integer
        Get
            Return mVerlaufToolBack
        End Get

        Set(ByVal value As Integer)
            mVerlaufToolBack = value
        End Set
    End Property
    '  Für die Flächen und Verläufe

    Friend Property VerlaufToolFrame() As Integer
        Get
            Return mVerlaufToolFrame
        End Get

        Set(ByVal value As Integer)
            mVerlaufToolFrame = value
        End Set
    End Property
    '  Breite eines Menubuttons

    Friend Property Menubreite() As Integer
        Get
            Return mMenubreite
        End Get

        Set(ByVal value As Integer)
            mMenubreite = value
        End Set
    End Property
    '  Breite eines Menubuttons
    '  + Platz für die Shadow

    Friend Property Abstand() As Integer
        Get
            Return mAbstand
        End Get

        Set(ByVal value As Integer)
            mAbstand = value
        End Set
    End Property
    '  zwischen dem Totalrand und den Menübuttons

    Friend Property RadiusHintergrund() As Integer
        Get
            Return mRadiusHintergrund
        End Get

        Set(ByVal value As Integer)
            mRadiusHintergrund = value
        End Set
    End Property
    '  Breite der Rundung der Dialoge


    '  Farben Toolbars
    Friend Property ForeColorEbene0() As System.Drawing.Color
        Get
            Return cForeColorEbene0
        End Get

        Set(ByVal value As System.Drawing.Color)
            cForeColorEbene0 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property BackColor1Ebene0() As System.Drawing.Color
        Get
            Return cBackColor1Ebene0
        End Get

        Set(ByVal value As System.Drawing.Color)
            cBackColor1Ebene0 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property BackColor2Ebene0() As System.Drawing.Color
        Get
            Return cBackColor2Ebene0
        End Get

        Set(ByVal value As System.Drawing.Color)
            cBackColor2Ebene0 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property FramColor1Ebene0() As System.Drawing.Color
        Get
            Return cFramColor1Ebene0
        End Get

        Set(ByVal value As System.Drawing.Color)
            cFramColor1Ebene0 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property FramColor2Ebene0() As System.Drawing.Color
        Get
            Return cFramColor2Ebene0
        End Get

        Set(ByVal value As System.Drawing.Color)
            cFramColor2Ebene0 = value
        End Set
    End Property
    '  Farben Toolbars

    '  Für die Flächen und Verläufe
    Friend Property VerlaufEbene0Back() As Integer
        Get
            Return mVerlaufEbene0Back
        End Get

        Set(ByVal value As Integer)
            mVerlaufEbene0Back = value
        End Set
    End Property
    '  Für die Flächen und Verläufe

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
    '  Farben Toolbars
    Friend Property ForeColorEbene1() As System.Drawing.Color
        Get
            Return cForeColorEbene1
        End Get

        Set(ByVal value As System.Drawing.Color)
            cForeColorEbene1 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property BackColor1Ebene1() As System.Drawing.Color
        Get
            Return cBackColor1Ebene1
        End Get

        Set(ByVal value As System.Drawing.Color)
            cBackColor1Ebene1 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property BackColor2Ebene1() As System.Drawing.Color
        Get
            Return cBackColor2Ebene1
        End Get

        Set(ByVal value As System.Drawing.Color)
            cBackColor2Ebene1 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property FramColor1Ebene1() As System.Drawing.Color
        Get
            Return cFramColor1Ebene1
        End Get

        Set(ByVal value As System.Drawing.Color)
            cFramColor1Ebene1 = value
        End Set
    End Property
    '  Farben Toolbars


    Friend Property FramColor2Ebene1() As System.Drawing.Color
        Get
            Return cFramColor2Ebene1
        End Get

        Set(ByVal value As System.Drawing.Color)
            cFramColor2Ebene1 = value
        End Set
    End Property
    '  Farben Toolbars

    '  Für die Flächen und Verläufe
    Friend Property VerlaufEbene1Back() As Integer
        Get
            Return mVerlaufEbene1Back
        End Get

        Set(ByVal value As Integer)
            mVerlaufEbene1Back = value
        End Set
    End Property
    '  Für die Flächen und Verläufe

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
    '  Farben Toolbars

    Friend Property HochEbene0() As Integer
        Get
            Return mHochEbene0
        End Get

        Set(ByVal value As Integer)
            mHochEbene0 = value
        End Set
    End Property

    Friend Property HochEbene1() As Integer
        Get
            Return mHochEbene1
        End Get

        Set(ByVal value As Integer)
            mHochEbene1 = value
        End Set
    End Property



    ''' <summary>
    ''' Order matters here: LadeAusDB runs first, so the file gets the stored row, not unsaved
    ''' edits. Edits made through the properties but not written with SchreibeInDB are overwritten
    ''' whenever the row exists. If no row exists, the current values stay, but the size corrections
    ''' still apply.
    ''' </summary>
    Public Sub SavePatch()
        LadeAusDB()
        SaveStatePatch()
    End Sub
    Private Sub SaveStatePatch()
        Dim FileName As String
        Dim myFileStream As IO.FileStream
        ' The name is appended directly, so gbl_AppPfad must already end with a path separator.
        ' LoadStatePatch builds the same path in the same way.
        FileName = gbl_AppPfad & "LayoutPatch.dat"
        ' Schreibschutz entfernen
        If Fl.RemoveWriteProtection(FileName) Then
            ' The old file is deleted because FileMode.OpenOrCreate does not truncate. A shorter
            ' new JSON text would otherwise leave old bytes after it and make the file unreadable
            ' for LoadStatePatch.
            If (IO.File.Exists(FileName)) Then IO.File.Delete(FileName)
            myFileStream = New IO.FileStream(FileName, IO.FileMode.OpenOrCreate)
            Dim json_serializer As New Newtonsoft.Json.JsonSerializer()
            ' With IgnoreSerializableAttribute set to False, Json.NET serializes a type marked
            ' Serializable by its fields, private ones included, and ignores the properties.
            ' Without this setting, the Friend properties and private fields would not be written
            ' at all. LoadStatePatch must use the same setting to read the file back.
            json_serializer.ContractResolver = New Newtonsoft.Json.Serialization.DefaultContractResolver() With {.IgnoreSerializableAttribute = False}
            Using writer As New IO.StreamWriter(myFileStream)
                ' No Try block surrounds this, so an IO or serialization error goes to the caller
                ' of SavePatch.
                json_serializer.Serialize(writer, Me)
            End Using
            myFileStream.Close()
        End If
    End Sub
    ''' <summary>
    ''' Shared factory that returns a ready instance in every case: the loaded one, or a new one
    ''' with the field defaults. It does not run LadeAusDB or the range corrections; it relies on
    ''' SaveStatePatch having written values that were already corrected.
    ''' </summary>
    Public Shared Function LoadStatePatch() As ClsLayoutPatch
        Dim FileName As String
        Dim json_serializer As Newtonsoft.Json.JsonSerializer
        Dim myFileStream As IO.FileStream
        FileName = gbl_AppPfad & "LayoutPatch.dat"
        ' The default instance is assigned first, so every early exit below still returns a usable
        ' object.
        LoadStatePatch = New ClsLayoutPatch()
        If (IO.File.Exists(FileName)) Then
            myFileStream = Nothing
            ' The empty Catch treats any failure as "no file": locked file, invalid JSON or a type
            ' mismatch. The defaults are returned and the error is not reported.
            Try
                json_serializer = New Newtonsoft.Json.JsonSerializer()
                json_serializer.ContractResolver = New Newtonsoft.Json.Serialization.DefaultContractResolver() With {.IgnoreSerializableAttribute = False}
                myFileStream = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
                Using reader As New IO.StreamReader(myFileStream)
                    Dim geladen As ClsLayoutPatch = DirectCast(json_serializer.Deserialize(reader, GetType(ClsLayoutPatch)), ClsLayoutPatch)
                    ' Json.NET returns Nothing for an empty file. In that case the default
                    ' instance set above is kept.
                    If geladen IsNot Nothing Then LoadStatePatch = geladen
                End Using
                myFileStream.Close()
            Catch
            End Try
        End If
    End Function
    ''' <summary>
    ''' Fills every field from the BLPConfig row keyed by mZimmerSpiegelName, then forces the sizes
    ''' into usable ranges. It is private and is only called from SavePatch.
    ''' </summary>
    Private Sub LadeAusDB()
        ' Each column's position in this list is the index used below, 0 to 31. A column added or
        ' moved here must shift every GetString, GetInt and GetBool call after it.
        Dim AbfrageFeld As String = "HintergrundZimmer, HintergrundRaster," & _
            "ForeColorTool,BackColor1Tool,BackColor2Tool,FramColor1Tool,FramColor2Tool,VerlaufToolBack,VerlaufToolFrame,Menubreite,Abstand,RadiusHintergrund, " & _
            "ForeColorEbene0,BackColor1Ebene0,BackColor2Ebene0,FramColor1Ebene0,FramColor2Ebene0,VerlaufEbene0Back,VerlaufEbene0Frame,Ebene0Rundbuttons,Ebene0Radius, " & _
            "ForeColorEbene1,BackColor1Ebene1,BackColor2Ebene1,FramColor1Ebene1,FramColor2Ebene1,VerlaufEbene1Back,VerlaufEbene1Frame,Ebene1Rundbuttons,Ebene1Radius,HochEbene0,HochEbene1"

        Dim AbfrageString As String = "SELECT " & AbfrageFeld & " FROM BLPConfig WHERE ID = {$};"
        ' The key goes into the single {$} placeholder through Fl.ImplantSQL. The reader is closed
        ' with Con.ReaderClos once the loop ends.
        Dim rsData As OleDb.OleDbDataReader = Con.ReaderRead(Fl.ImplantSQL(AbfrageString, mZimmerSpiegelName))
        ' Each row found overwrites all fields, so with several rows the last one wins. With no
        ' row, every field keeps its previous value and only the corrections below change
        ' anything.
        While rsData.Read()
            With Fl
                mHintergrundZimmer = .GetString(0, rsData)                   '  und das Hintergrundbild
                mHintergrundRaster = .GetString(1, rsData)                   '  und das Hintergrundbild
                ' Colour columns hold ToArgb integers, as written by SchreibeInDB. FromArgb
                ' reverses that, including the alpha byte.
                cForeColorTool = System.Drawing.Color.FromArgb(.GetInt(2, rsData))
                cBackColor1Tool = System.Drawing.Color.FromArgb(.GetInt(3, rsData))
                cBackColor2Tool = System.Drawing.Color.FromArgb(.GetInt(4, rsData))
                cFramColor1Tool = System.Drawing.Color.FromArgb(.GetInt(5, rsData))
                cFramColor2Tool = System.Drawing.Color.FromArgb(.GetInt(6, rsData))
                mVerlaufToolBack = .GetInt(7, rsData)                        '  Für die Flächen und Verläufe
                mVerlaufToolFrame = .GetInt(8, rsData)                       '  Für die Flächen und Verläufe
                mMenubreite = .GetInt(9, rsData)                             '  Breite eines Menubuttons
                mAbstand = .GetInt(10, rsData)                               '  zwischen dem Totalrand und den Menübuttons
                mRadiusHintergrund = .GetInt(11, rsData)                     '  Breite der Rundung der Dialoge
                cForeColorEbene0 = System.Drawing.Color.FromArgb(.GetInt(12, rsData))
                cBackColor1Ebene0 = System.Drawing.Color.FromArgb(.GetInt(13, rsData))
                cBackColor2Ebene0 = System.Drawing.Color.FromArgb(.GetInt(14, rsData))
                cFramColor1Ebene0 = System.Drawing.Color.FromArgb(.GetInt(15, rsData))
                cFramColor2Ebene0 = System.Drawing.Color.FromArgb(.GetInt(16, rsData))
                mVerlaufEbene0Back = .GetInt(17, rsData)                     '  Für die Flächen und Verläufe
                mVerlaufEbene0Frame = .GetInt(18, rsData)                    '  Für die Flächen und Verläufe
                ' The round-button flags are the only Boolean columns. SchreibeInDB writes them
                ' through {!} placeholders.
                mEbene0Rundbuttons = .GetBool(19, rsData)
                mEbene0Radius = .GetInt(20, rsData)
                cForeColorEbene1 = System.Drawing.Color.FromArgb(.GetInt(21, rsData))
                cBackColor1Ebene1 = System.Drawing.Color.FromArgb(.GetInt(22, rsData))
                cBackColor2Ebene1 = System.Drawing.Color.FromArgb(.GetInt(23, rsData))
                cFramColor1Ebene1 = System.Drawing.Color.FromArgb(.GetInt(24, rsData))
                cFramColor2Ebene1 = System.Drawing.Color.FromArgb(.GetInt(25, rsData))
                mVerlaufEbene1Back = .GetInt(26, rsData)                     '  Für die Flächen und Verläufe
                mVerlaufEbene1Frame = .GetInt(27, rsData)                    '  Für die Flächen und Verläufe
                mEbene1Rundbuttons = .GetBool(28, rsData)
                mEbene1Radius = .GetInt(29, rsData)
                mHochEbene0 = .GetInt(30, rsData)
                mHochEbene1 = .GetInt(31, rsData)

            End With
        End While
        Con.ReaderClos(rsData)

        ' Abstand is clamped to 1 to 10. For example, 0 becomes 1, 15 becomes 10, and 4 stays 4.
        If mAbstand < 1 Then mAbstand = 1
        If mAbstand > 10 Then mAbstand = 10
        ' Menubreite is not clamped but reset. Any value below 2 or above 30 becomes 8, so 1 gives
        ' 8 and 31 gives 8, while 2 and 30 stay.
        If mMenubreite < 2 Then mMenubreite = 8
        If mMenubreite > 30 Then mMenubreite = 8
        ' Heights have only a lower bound. A missing or zero value, or 9, becomes 22, while 10 or
        ' more is kept unchanged.
        If mHochEbene0 < 10 Then mHochEbene0 = 22
        If mHochEbene1 < 10 Then mHochEbene1 = 22

    End Sub
    ''' <summary>
    ''' Stores the current field values, without any range corrections, in the row keyed by
    ''' mZimmerSpiegelName. It updates the row when it exists and inserts it otherwise.
    ''' </summary>
    Public Sub SchreibeInDB()
        Dim tmpAbfragefeld As String = ""
        Dim AbfrageString As String = Fl.ImplantSQL("SELECT ID FROM BLPConfig WHERE ID = {$};", mZimmerSpiegelName)
        ' The row counts as existing when this scalar query yields a non-empty string from
        ' Fl.IsLeerStr's point of view. An empty result leads to the INSERT branch.
        tmpAbfragefeld = Con.ExecuteSCString(AbfrageString)
        If Not Fl.IsLeerStr(tmpAbfragefeld) Then
            AbfrageString = "UPDATE BLPConfig SET HintergrundZimmer={$}, HintergrundRaster={$}," & _
            "ForeColorTool={#},BackColor1Tool={#},BackColor2Tool={#},FramColor1Tool={#},FramColor2Tool={#},VerlaufToolBack={#}, VerlaufToolFrame={#},Menubreite={#},Abstand={#},RadiusHintergrund={#}, " & _
            "ForeColorEbene0={#},BackColor1Ebene0={#},BackColor2Ebene0={#},FramColor1Ebene0={#},FramColor2Ebene0={#},VerlaufEbene0Back={#},VerlaufEbene0Frame={#},Ebene0Rundbuttons={!},Ebene0Radius={#}, " & _
            "ForeColorEbene1={#},BackColor1Ebene1={#},BackColor2Ebene1={#},FramColor1Ebene1={#},FramColor2Ebene1={#},VerlaufEbene1Back={#},VerlaufEbene1Frame={#},Ebene1Rundbuttons={!},Ebene1Radius={#},HochEbene0={#},HochEbene1={#} WHERE ID = {$};"
        Else
            ' ID is placed last in the column list so that the INSERT has the same placeholder
            ' sequence as the UPDATE, whose WHERE ID comes at the end. Both branches then share
            ' one argument list.
            AbfrageString = "INSERT INTO BLPConfig (HintergrundZimmer,HintergrundRaster," & _
            "ForeColorTool,BackColor1Tool,BackColor2Tool,FramColor1Tool,FramColor2Tool,VerlaufToolBack,VerlaufToolFrame,Menubreite,Abstand,RadiusHintergrund, " & _
            "ForeColorEbene0,BackColor1Ebene0,BackColor2Ebene0,FramColor1Ebene0,FramColor2Ebene0,VerlaufEbene0Back,VerlaufEbene0Frame,Ebene0Rundbuttons,Ebene0Radius, " & _
            "ForeColorEbene1,BackColor1Ebene1,BackColor2Ebene1,FramColor1Ebene1,FramColor2Ebene1,VerlaufEbene1Back,VerlaufEbene1Frame,Ebene1Rundbuttons,Ebene1Radius,HochEbene0,HochEbene1, " & _
            "ID) VALUES ({$},{$},{#},{#},{#},{#},{#},{#},{#},{#},{#},{#}, {#},{#},{#},{#},{#},{#},{#},{!},{#}, {#},{#},{#},{#},{#},{#},{#},{!},{#},{#},{#}, {$});"
        End If
        ' The arguments follow the placeholder order of both statements: two strings for {$},
        ' integers and ARGB values for {#}, the two Boolean flags for {!}, and the key last. A
        ' column added to one statement must also be added at the same position here and in the
        ' other statement.
        AbfrageString = Fl.ImplantSQL(AbfrageString, mHintergrundZimmer, mHintergrundRaster, _
            cForeColorTool.ToArgb, cBackColor1Tool.ToArgb, cBackColor2Tool.ToArgb, cFramColor1Tool.ToArgb, cFramColor2Tool.ToArgb, mVerlaufToolBack, mVerlaufToolFrame, mMenubreite, mAbstand, mRadiusHintergrund, _
            cForeColorEbene0.ToArgb, cBackColor1Ebene0.ToArgb, cBackColor2Ebene0.ToArgb, cFramColor1Ebene0.ToArgb, cFramColor2Ebene0.ToArgb, mVerlaufEbene0Back, mVerlaufEbene0Frame, mEbene0Rundbuttons, mEbene0Radius, _
            cForeColorEbene1.ToArgb, cBackColor1Ebene1.ToArgb, cBackColor2Ebene1.ToArgb, cFramColor1Ebene1.ToArgb, cFramColor2Ebene1.ToArgb, mVerlaufEbene1Back, mVerlaufEbene1Frame, mEbene1Rundbuttons, mEbene1Radius, mHochEbene0, mHochEbene1, _
            mZimmerSpiegelName)
        ' No result is checked, so a failed write is noticed only through whatever Con.ExecuteNQ
        ' itself does.
        Con.ExecuteNQ(AbfrageString)
    End Sub
End Class
