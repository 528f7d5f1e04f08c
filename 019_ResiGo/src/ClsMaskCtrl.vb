''' <summary>
''' Drives a data-entry form for one database table. It reads field definitions from the Tag strings
''' of the form's controls and builds SELECT, INSERT, UPDATE and DELETE templates with typed {…}
''' placeholders from them. The user moves between view, edit and new modes through a generated tool
''' strip, function keys and a status bar. Init must run once, after the configuration properties
''' are set; it walks the controls into the Fld list, whose order fixes the column order used by
''' FillDisplay, MachTestString and the save path. Navigation and closing first ask
''' IsDatenGeaendert, which compares a snapshot string of the field values with their current state,
''' and record locks through cSperr are taken before edit or delete and released on moves. Mask
''' class 1 prefixes keys with the CID, class 2 joins a companion _Companys table, and events let
''' the owning form veto saves and deletes or react to each state change.
''' </summary>
Friend Class ClsMaskCtrl

#Region "Declarations"

    ''' <summary>
    ''' Raised at fixed points of the record life cycle. SaveTest and VorDelete pass Cancel ByRef,
    ''' so a handler can set it to True and stop SpeichernMC or Delete. VorDeleteTest fires before
    ''' DeleteTest reads DeleteTestTabellen, so a handler can still change that list.
    ''' </summary>
    Friend Event SaveTest(ByRef Cancel As Boolean)
    Friend Event VorNeu()
    Friend Event Neu()
    Friend Event IsEdit()
    Friend Event IsShow()
    Friend Event VorDelete(ByRef Cancel As Boolean)
    Friend Event Deleted()
    Friend Event Saved()
    Friend Event Suche()
    Friend Event KeyChange(ByVal OldKey As String, ByVal NewKey As String)
    Friend Event VorDeleteTest()

    Friend ExCls As New ClsMaskctrlHilfsklasse

    ''' <summary>
    ''' One entry of Fld per tagged control, filled by TagInterpeter from the Tag text
    ''' 'FldTyp;FldName;DataTyp;RefTable;RefFld'. FldTyp 1 marks the key field, 20/21/30/31 are
    ''' combo lists (21 and 31 filtered by CID), and 90 or more keeps the control out of every SQL
    ''' statement. DataTyp is the placeholder character: $ text, # integer, % single, € decimal, @
    ''' and § dates, ! boolean. ListTyp holds a combo's DropDownStyle as an integer, or -1 for a
    ''' non-combo with reference columns.
    ''' </summary>
    Public Structure FldObjecte
        Public Obj As Object
        Public FldTyp As Integer
        Public FldName As String
        Public DataTyp As String
        Public RefTable As String
        Public RefFld As String
        Public ListTyp As Integer
    End Structure

    ''' <summary>
    ''' Navigation targets for MakeMoveString: first and last use a MIN/MAX subquery, next and
    ''' previous compare against the current key, and mExact selects the current key itself.
    ''' </summary>
    Private Enum MMove
        MFirst = 0
        MNext = 1
        MPrev = 2
        MLast = 3
        mExact = 4
    End Enum

    ''' <summary>
    ''' The host form; its KeyDown, KeyUp and Closing events are handled in this class, as are the
    ''' tool strip's MouseHover and the key box's Validating.
    ''' </summary>
    Private WithEvents mFenster As Form
    Private WithEvents mToolStrip As New ToolStrip
    Private mStatusbar As New StatusBar
    Private mTabControl As TabControl
    Private WithEvents mKeyObj As TextBox
    Private mCombo As ComboBox
    Private Txa() As String
    ''' <summary>
    ''' Boxed FldObjecte values in depth-first control order. The i-th entry with FldTyp below 90 is
    ''' the i-th column of SelectSQL and fills the i-th placeholder of InsertSQL or UpdateSQL, so
    ''' this order must not change after Init.
    ''' </summary>
    Public Fld As New ArrayList

    ''' <summary>
    ''' Positions of the Edit, New, Save and Delete buttons in mToolStrip.Items, set by
    ''' ToolStripInit; with SingleMask the New and Delete positions are never assigned and keep 0.
    ''' </summary>
    Private mDelButton, mSaveButton, mNewButton, mEditButton As Integer
    Private mTabelle As String = ""
    Private mKeyFeld As String = ""
    Private mFldDataTyp As String = ""
    Private mMaskenklasse As Integer = 0   '0 = festGlobal
    '1 = globool mit Feld CID, 
    '2 = PrivateCompany mit Tabelle "z.B"Bewerber_Companys" 
    Private mSingleMask As Boolean = False
    Private mSelectBedingung As String = ""
    Private mSelectBrowser As String = ""
    Private mEditMode As Boolean = False
    Private mNewMode As Boolean = False
    Private mBeendenGetestet As Boolean
    Private mZwangsspeichern As Boolean
    Private mCoppy As Boolean = False
    Private mSuchButton As Boolean = False

    ''' <summary>
    ''' mAktuellerKey is the trimmed key of the record loaded from the database. It anchors
    ''' next/previous and is the WHERE value of updates even after the key box was edited.
    ''' mRettTeststring below is the snapshot of field values taken when a record was shown or a new
    ''' entry began.
    ''' </summary>
    Private mAktuellerKey As String = ""
    Private mRettTeststring As String = ""
    ''' <summary>
    ''' Column lists collected by TagInterpeter, each entry followed by ', ': SQX plain names for
    ''' INSERT, SQS table-qualified names for SELECT, SQU 'name= {type}' pairs for UPDATE and SQI
    ''' '{type}' value placeholders. Init trims the last separator and then sets all four to
    ''' Nothing.
    ''' </summary>
    Private SQX As New Text.StringBuilder(256)
    Private SQS As New Text.StringBuilder(256)
    Private SQU As New Text.StringBuilder(256)
    Private SQI As New Text.StringBuilder(256)

    ''' <summary>
    ''' Statement templates built once in Init; their {type} placeholders are filled per call, first
    ''' by KonvertToObjectTyp for the fields, then for the key or CID that remains at the end.
    ''' </summary>
    Private SelectSQL As String = ""
    Private BrowsSQL As String = ""
    Private UpdateSQL As String = ""
    Private InsertSQL As String = ""
    Private DeleteSQL As String = ""
    ''' <summary>
    ''' Filters appended by MakeMoveString: Insert2 follows 'FROM table' inside the MIN/MAX
    ''' subquery, and Insert1 follows the key comparison of next/previous; both stay empty in mask
    ''' class 0. InsertFrom replaces 'FROM table' with a join on table_Companys in mask class 2.
    ''' </summary>
    Private Insert2 As String = ""
    Private Insert1 As String = ""
    Private InsertFrom As String = ""
    ''' <summary>
    ''' Comma-separated table names. DeleteTest checks the mDeletTestString tables before a delete;
    ''' TriggerChange tables get the new key after a save; TriggerNull tables get an empty key and
    ''' TriggerDelete tables lose their rows after a delete. Every listed table needs a column with
    ''' the key field's name.
    ''' </summary>
    Private mDeletTestString As String = ""
    Private TriggerChange As String = ""
    Private TriggerNull As String = ""
    Private TriggerDelete As String = ""

    ''' <summary>
    ''' Values concatenated by the last successful FillDisplay, or empty when it found no row;
    ''' Display copies it into mRettTeststring.
    ''' </summary>
    Private mFillTestString As String = ""
    ''' <summary>
    ''' Read once when the instance is created, so a later change of Cnf.CID does not reach a mask
    ''' that is already open.
    ''' </summary>
    Private mCID As String = Cnf.CID

    Private Const cKOM As String = ","
    Private Const cDOT As String = "."
    Private Const cHK As String = "'"
    Private Const cII As String = "INSERT INTO "
    Private Const cWHE As String = " WHERE "
    Private Const cGatter As String = "#"

    Private mHelpPr As New HelpProvider
    Private mHelpNamespace As String = ""

    ''' <summary>
    ''' cSperr holds the record lock. mSperreGesetzt records whether this mask currently owns one,
    ''' so SatzFreigeben only releases locks taken by SatztSperren. mNotEdit, mNotNew and mNotDel
    ''' block editing, new entries and deletion.
    ''' </summary>
    Private cSperr As New ClsSatzsperre
    Private mSperreGesetzt As Boolean = False
    Private mNotEdit As Boolean
    Private mNotNew As Boolean
    Private mNotDel As Boolean

    ''' <summary>
    ''' True while FillDisplay writes database values into the controls; exposed through
    ''' DisplayInAktion.
    ''' </summary>
    Private mDisplayInAktion As Boolean = False
    Private RemoveTabs As New ArrayList

#End Region

#Region "Instanzierung"

    ''' <summary>
    ''' Only keeps the form. The wait cursor set here stays until Init has loaded the first record
    ''' and resets it.
    ''' </summary>
    Friend Sub New(ByVal Fenster As Form)
        mFenster = Fenster
        Cursor.Current = Cursors.WaitCursor
    End Sub

#End Region

#Region "Init"

    ''' <summary>
    ''' Builds the mask for Tabelle and shows the form. Maskenklasse, SelectBedingung, SingleMask
    ''' and SuchButton must be set before this call, because FormInit and the SQL building read them
    ''' here. An empty Key starts at the smallest key; otherwise that key is loaded. ShowDialog
    ''' chooses modal display. Init can run only once per instance, because it discards the column
    ''' builders at its end.
    ''' </summary>
    Friend Sub Init(ByVal Tabelle As String, Optional ByVal Key As String = "", Optional ByVal ShowDialog As Boolean = False)
        Dim SelectFelder As String
        Dim InsertFelder As String

        ' FormInit must come first: it locates mTabControl and creates the tool strip and status
        ' bar that the later Display or NeuerEintrag call updates.
        Call FormInit()

        mTabelle = Tabelle

        Dim Ctrls As Control.ControlCollection = mFenster.Controls    ' fügt Control in ArrayList ein und wandelt Strings 
        RemoveTabs.Clear()
        AllControls(Ctrls)

        ' Removes the trailing ', ' of the last field from each list. At least one tagged field
        ' with FldTyp below 90 is required; otherwise the Length would go negative and
        ' StringBuilder throws.
        SQU.Length -= 2
        SQI.Length -= 2
        SQS.Length -= 2
        SQX.Length -= 2

        SelectFelder = SQS.ToString
        InsertFelder = SQX.ToString

        ' For a table T, InsertFrom is ' FROM T INNER JOIN T_Companys ON T.T_ID = T_Companys.T_ID
        ' '. It later replaces 'FROM T' in exact, next and previous queries, so the _Companys
        ' filter in Insert1 can refer to the joined table.
        If mMaskenklasse = 2 Then
            Dim tmp As New Text.StringBuilder(128)
            With tmp
                .Append(" FROM ")
                .Append(mTabelle)
                .Append(" INNER JOIN ")
                .Append(mTabelle)
                .Append("_Companys ON ")
                .Append(mTabelle)
                .Append(".")
                .Append(mTabelle)
                .Append("_ID = ")
                .Append(mTabelle)
                .Append("_Companys.")
                .Append(mTabelle)
                .Append("_ID ")
            End With
            InsertFrom = tmp.ToString
            tmp = Nothing
        End If

        ' SQS now reads 'T.A, T.B FROM T WHERE T.K ' for table T with fields A and B and key K, so
        ' each query only needs the key condition that MakeMoveString returns.
        With SQS
            .Append(" FROM ")
            .Append(mTabelle)
            .Append(cWHE)
            .Append(mTabelle)
            .Append(".")
            .Append(mKeyFeld)
            .Append(" ")
        End With

        ' Mask class 1 filters by CID plus the optional SelectBedingung. Class 2 filters by
        ' company through the join; the {$} in those filters is passed to Fl.ImplantSQL with
        ' Cnf.Companys_ID here, once, at Init time.
        If mMaskenklasse = 1 Then
            Insert2 = " WHERE CID = '" & mCID & "'" & mSelectBedingung
            Insert1 = " AND CID = '" & mCID & "'" & mSelectBedingung
        ElseIf mMaskenklasse = 2 Then
            Dim tmp As New Text.StringBuilder(128)
            With tmp
                .Append(" INNER JOIN ")
                .Append(mTabelle)
                .Append("_Companys ON ")
                .Append(mTabelle)
                .Append(".")
                .Append(mTabelle)
                .Append("_ID = ")
                .Append(mTabelle)
                .Append("_Companys.")
                .Append(mTabelle)
                .Append("_ID WHERE ")
                .Append(mTabelle)
                .Append("_Companys.Companys_ID= ")
                .Append("{$}")
                .Append(" ")
            End With
            Insert2 = tmp.ToString
            Insert2 = Fl.ImplantSQL(Insert2, Cnf.Companys_ID)
            tmp = Nothing
            Insert1 = "AND " & mTabelle & "_Companys.Companys_ID= {$} "
            Insert1 = Fl.ImplantSQL(Insert1, Cnf.Companys_ID)
        End If

        ' In mask class 1 the INSERT gets an extra CID column whose trailing {$} SpeichernMC fills
        ' with mCID, and UPDATE and DELETE add 'AND CID = ...'. The key comparison uses the key
        ' field's own DataTyp, e.g. 'UPDATE T SET K= {$}, A= {$} WHERE K={$};' for an all-text
        ' table.
        If mMaskenklasse = 1 Then
            InsertSQL = cII & mTabelle & " (" & InsertFelder & ", CID) VALUES(" & SQI.ToString & ",{$});"
            UpdateSQL = "UPDATE " & mTabelle & " SET " & SQU.ToString & cWHE & mKeyFeld & "={" & mFldDataTyp & "} AND CID = '" & mCID & "';"
            DeleteSQL = "DELETE FROM " & mTabelle & cWHE & mKeyFeld & "= {" & mFldDataTyp & "} AND CID = '" & mCID & "';"
        Else
            InsertSQL = cII & mTabelle & " (" & InsertFelder & ") VALUES(" & SQI.ToString & ");"
            UpdateSQL = "UPDATE " & mTabelle & " SET " & SQU.ToString & cWHE & mKeyFeld & "={" & mFldDataTyp & "};"
            DeleteSQL = "DELETE FROM " & mTabelle & cWHE & mKeyFeld & "= {" & mFldDataTyp & "};"
        End If

        ' SelectSQL ends in 'WHERE T.K ' and takes one MakeMoveString suffix, e.g. for MFirst in
        ' class 0: 'SELECT TOP 1 T.K, T.A FROM T WHERE T.K IN (SELECT MIN(T.K) AS X FROM T);'.
        ' BrowsSQL selects every row whose key is not empty.
        SelectSQL = "SELECT TOP 1 " & SQS.ToString
        BrowsSQL = "SELECT " & SQS.ToString & "<>'';"

        SQS = Nothing : SQU = Nothing : SQI = Nothing : SQX = Nothing : SelectFelder = Nothing : InsertFelder = Nothing

        ' Both branches fall back to NeuerEintrag when FillDisplay finds no row, so an empty table
        ' or an unknown Key opens the mask in new mode.
        If Key = "" Then
            Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.MFirst)
            If FillDisplay(Fld, tmpSel) Then
                Display()
            Else
                NeuerEintrag()
            End If
        Else
            mAktuellerKey = Key.Trim
            Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.mExact)
            ' Class 2 swaps the plain FROM for the inner join, so the exact lookup only finds a
            ' row that has a matching T_Companys entry.
            If mMaskenklasse = 2 Then
                tmpSel = Replace(tmpSel, "FROM " & mTabelle, InsertFrom)
            End If
            If FillDisplay(Fld, tmpSel) Then
                Display()
            Else
                NeuerEintrag()
            End If
        End If

        Mu.TransWindow(mFenster)

        Cursor.Current = Cursors.Default
        ' The wait cursor from the constructor ends here; with ShowDialog the call returns only
        ' after the form has closed.
        If ShowDialog Then
            mFenster.ShowDialog()
        Else
            mFenster.Show()
        End If
    End Sub

    ''' <summary>
    ''' Prepares the host form. It sets a fixed border, centres it and turns on KeyPreview so
    ''' KeyDown sees function keys before the focused control. It then enlarges the form by the
    ''' heights of the added tool strip and status bar, with a minimum width of 530.
    ''' </summary>
    Private Sub FormInit()
        Dim Heightt As Integer
        Dim Widht As Integer
        Dim ctrl As Control

        With mFenster
            Heightt = .Height
            Widht = .Width
            ' === Tastendrücke abfangen == '
            .KeyPreview = True
            ' === Minimizebox raus == '
            .Icon = Cnf.icon
            .MaximizeBox = False
            .MinimizeBox = False
            .FormBorderStyle = FormBorderStyle.FixedSingle
            .WindowState = FormWindowState.Normal
            .StartPosition = FormStartPosition.CenterScreen

            ' === TabControl finden == '
            For Each ctrl In mFenster.Controls
                ' Only the first TabControl among the form's direct children is checked, and it is
                ' taken only when named 'TabControl'. Later lines and TabInit dereference
                ' mTabControl, so a form without such a control fails here.
                If TypeOf ctrl Is TabControl Then
                    If ctrl.Name = "TabControl" Then
                        mTabControl = CType(ctrl, TabControl)
                    End If
                    Exit For
                End If
            Next

            .Controls.Add(mToolStrip)
            .Controls.Add(mStatusbar)
            StatusbarInit()
            ToolStripInit()
            ' The new bars take space from the client area, so the height grows by theirs to keep
            ' the original room for the tab control, which Dock Fill then stretches between the
            ' top tool strip and the bottom status bar.
            Heightt = Heightt + mToolStrip.Height + mStatusbar.Height

            If Widht < 530 Then
                Widht = 530
            End If
            .Size = New Size(Widht, Heightt)
            mTabControl.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            mTabControl.Dock = DockStyle.Fill
        End With
    End Sub

    ''' <summary>
    ''' Maps keys to the same command strings the tool-strip buttons carry, so keyboard and mouse
    ''' share ButtonKlick. Escape in edit mode discards the changes: it releases the lock, reloads
    ''' the current key from the database and disables the tab pages again. In any other mode Escape
    ''' closes the mask.
    ''' </summary>
    Private Sub KeyControl(ByVal e As KeyEventArgs)
        Select Case e.KeyCode
            Case Keys.Escape
                If mEditMode = True Then    'Beim edieren immer wieder ursprungsinhalt?!?!
                    mEditMode = False
                    SatzFreigeben()
                    If FillDisplay(Fld, SelectSQL & MakeMoveString(MMove.mExact)) Then
                        Display()
                    End If
                    TabInit(True)
                Else
                    ButtonKlick("ende")
                End If
            Case Keys.F2
                ButtonKlick("such")
            Case Keys.F3
                ButtonKlick("links")
            Case Keys.F4
                ButtonKlick("rechts")
            Case Keys.F5
                ButtonKlick("edit")
            Case Keys.F6
                ButtonKlick("neu")
            Case Keys.F7
                ButtonKlick("del")
            Case Keys.F12
                ButtonKlick("save")
            Case Keys.PageUp
                ButtonKlick("endelinks")
            Case Keys.PageDown
                ButtonKlick("enderechts")
        End Select
    End Sub

    ''' <summary>
    ''' Loads the record with key Kennung. An empty Kennung does nothing, and when IsDatenGeaendert
    ''' returns False the current record stays. A key that is not found starts a new entry.
    ''' </summary>
    Friend Sub GetRecord(ByVal Kennung As String)
        If Not Fl.IsLeerStr(Kennung) Then
            If Not IsDatenGeaendert() Then Exit Sub
            SatzFreigeben()
            mAktuellerKey = Kennung.Trim
            Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.mExact)
            If mMaskenklasse = 2 Then
                tmpSel = Replace(tmpSel, "FROM " & mTabelle, InsertFrom)
            End If
            If FillDisplay(Fld, tmpSel) Then
                Display()
            Else
                NeuerEintrag()
            End If
        End If
    End Sub

#End Region

#Region "Toolbar"

    ''' <summary>
    ''' Central command dispatcher for tool-strip tags and function keys. The Static Inarb flag
    ''' ignores any command that arrives while another is still running, for example while a message
    ''' box of the first one is open. Each Exit Select still reaches the reset at the end.
    ''' </summary>
    Friend Sub ButtonKlick(ByVal Button As String)
        Static Inarb As Boolean

        If Inarb Then Exit Sub
        Inarb = True

        Select Case Button

            ' Delete flow: release any old lock, lock the current record, check dependent tables
            ' with DeleteTest, require MessageReturn.YES from Mel.Message(7), then delete.
            ' Afterwards the next record is shown, or the first one when there is no next, or a
            ' new entry when nothing is left.
            Case "del"
                SatzFreigeben()
                If Not mNotDel Then
                    If SatztSperren() Then
                        Dim DelKey As String = mAktuellerKey
                        If DeleteTest() Then
                            If Mel.Message(7) = MessageReturn.YES Then
                                If [Delete]() Then
                                    ' mAktuellerKey is set back to the deleted key so MNext
                                    ' searches from its position and finds the following record.
                                    ' SatzFreigeben(DelKey) names the key explicitly instead of
                                    ' reading the key box.
                                    mAktuellerKey = DelKey
                                    SatzFreigeben(DelKey)
                                    Dim tmp As String = SelectSQL & MakeMoveString(MMove.MNext)
                                    If mMaskenklasse = 2 Then
                                        tmp = Replace(tmp, "FROM " & mTabelle, InsertFrom)
                                    End If

                                    If FillDisplay(Fld, tmp) Then
                                        Display()
                                    ElseIf FillDisplay(Fld, SelectSQL & MakeMoveString(MMove.MFirst)) Then
                                        Display()
                                    Else
                                        NeuerEintrag()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            ' mCoppy is True while Alt is held (see mFenster_KeyDown), so Alt+F6 or an Alt-click
            ' on New keeps the current field values and clears only the key. Both flags are reset
            ' afterwards, whether or not a new entry was started.
            Case "neu"
                Dim DatenGerettet As Boolean = False
                If mCoppy Then
                    DatenGerettet = True
                End If
                If Not mNotNew Then
                    If IsDatenGeaendert() Then
                        NeuerEintrag(DatenGerettet)
                    End If
                End If
                DatenGerettet = False : mCoppy = False

            Case "edit"
                If mNotEdit Then Exit Select
                Edit()

            Case "save"
                SpeichernMC()

            ' Each navigation command first lets IsDatenGeaendert save or keep unsaved changes and
            ' stops when it returns False. If the target query finds no row, the current record
            ' stays displayed. First and last filter through the MIN/MAX subquery with Insert2, so
            ' they need no FROM swap.
            Case "enderechts"
                If Not IsDatenGeaendert() Then Exit Select

                SatzFreigeben()
                Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.MLast)
                If FillDisplay(Fld, tmpSel) Then
                    Display()
                End If

            Case "endelinks"
                If Not IsDatenGeaendert() Then Exit Select

                SatzFreigeben()
                Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.MFirst)
                If FillDisplay(Fld, tmpSel) Then
                    Display()
                End If

            Case "rechts"
                If Not IsDatenGeaendert() Then Exit Select

                SatzFreigeben()
                Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.MNext)
                ' Next and previous append Insert1, which in mask class 2 refers to T_Companys, so
                ' the FROM must become the join first.
                If mMaskenklasse = 2 Then
                    tmpSel = Replace(tmpSel, "FROM " & mTabelle, InsertFrom)
                End If
                If FillDisplay(Fld, tmpSel) Then
                    Display()
                End If

            Case "links"
                If Not IsDatenGeaendert() Then Exit Select

                SatzFreigeben()
                Dim tmpSel As String = SelectSQL & MakeMoveString(MMove.MPrev)
                If mMaskenklasse = 2 Then
                    tmpSel = Replace(tmpSel, "FROM " & mTabelle, InsertFrom)
                End If
                If FillDisplay(Fld, tmpSel) Then
                    Display()
                End If

            ' Closing goes through Beenden, which may ask about unsaved data and can leave the
            ' form open.
            Case "ende"
                SatzFreigeben()
                Call Beenden()

            ' Search runs only when SuchButton is on and the current data may be left; a Suche
            ' handler can then show a record through GetRecord.
            Case "such"
                If mSuchButton = True Then
                    If IsDatenGeaendert() Then
                        SatzFreigeben()
                        RaiseEvent Suche()
                    End If
                End If
        End Select
        Inarb = False

    End Sub

    ''' <summary>
    ''' Recursively visits every control in depth-first order, so fields nested in tab pages and
    ''' panels are found. Only a tag beginning with a digit marks a data field for TagInterpeter.
    ''' </summary>
    Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)
        Dim Ctrl As Control
        Dim TagTxt As String = ""
        Dim SubColl As New ArrayList
        ' LastHelpCtrl carries the tag of the most recent tagged TabPage to the tagged controls
        ' visited after it, as their help keyword; an untagged TabPage clears it. Being Static, it
        ' keeps its value across the recursive calls.
        Static LastHelpCtrl As String = ""

        For Each Ctrl In Ctrls
            If Ctrl IsNot Nothing Then
                If Ctrl.Tag IsNot Nothing Then
                    TagTxt = CStr(Ctrl.Tag)

                    If TypeOf Ctrl Is TabPage Then
                        LastHelpCtrl = TagTxt
                    ElseIf LastHelpCtrl.Length > 0 Then
                        mHelpPr.SetHelpNavigator(Ctrl, HelpNavigator.Topic)
                        mHelpPr.SetHelpKeyword(Ctrl, LastHelpCtrl)
                    End If

                    If TagTxt.Length > 0 Then
                        If IsNumeric(Left(TagTxt, 1)) Then  'Nur dann handelt es sich um ein Fld
                            TagInterpeter(Ctrl, TagTxt)
                        End If
                    End If

                ElseIf TypeOf Ctrl Is TabPage Then
                    LastHelpCtrl = ""
                End If
                AllControls(Ctrl.Controls)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Parses one field tag into a FldObjecte, adds its column to the four SQL builders and appends
    ''' it to Me.Fld. Example: '30;Name;$;RefT;RefF' on a ComboBox gives FldTyp 30, FldName Name and
    ''' DataTyp '$', and fills the combo from RefT.RefF; '1;K;$' makes K the key and its control
    ''' mKeyObj.
    ''' </summary>
    Private Sub TagInterpeter(ByVal c As Object, ByVal TagTxt As String)

        Dim Fld As New FldObjecte
        Dim trenner() As String
        Dim Length As Integer

        ' Length is the upper bound, one less than the part count: two parts set type and name,
        ' three parts add DataTyp (otherwise '$'), and reference table and field need all five
        ' parts.
        trenner = Split(TagTxt, ";")
        Length = trenner.GetUpperBound(0)
        If Length > 0 Then
            Fld.FldTyp = CType(trenner(0), Integer)
            Fld.FldName = trenner(1)
        End If
        If Length > 1 Then
            Fld.DataTyp = trenner(2)
        Else
            Fld.DataTyp = "$"
        End If
        ' The combo is filled at once and its first entry selected, so the list exists before any
        ' record is loaded; mCombo only serves as a temporary here.
        If Length > 3 Then ' nur dann handelt es sich um ein ComboFld
            Fld.RefTable = trenner(3)
            Fld.RefFld = trenner(4)
            If TypeOf c Is ComboBox Then
                mCombo = CType(c, ComboBox)
                Fld.ListTyp = CType(mCombo.DropDownStyle, Integer)
                GetCombo(mCombo, Fld.RefTable, Fld.RefFld, Fld.ListTyp, Fld.FldTyp)
                If mCombo.Items.Count > 0 Then
                    mCombo.SelectedIndex = 0
                End If
            Else
                Fld.ListTyp = -1
            End If
        End If

        ' Fields typed 90 or more stay in Fld but are never selected or saved, so they take no
        ' column index in FillDisplay.
        If Fld.FldTyp < 90 Then
            SQS.Append(mTabelle)
            SQS.Append(".")
            SQS.Append(Fld.FldName)
            SQS.Append(", ")
            SQX.Append(Fld.FldName)
            SQX.Append(", ")
            SQU.Append(Fld.FldName)
            SQU.Append("= {")
            SQU.Append(Fld.DataTyp)
            SQU.Append("}, ")

            SQI.Append("{")
            SQI.Append(Fld.DataTyp)
            SQI.Append("}, ")

        End If

        ' The key control must be a TextBox, or this CType throws; if several tags carry FldTyp 1,
        ' the last one visited wins.
        If Fld.FldTyp = 1 Then
            mKeyFeld = Fld.FldName
            mFldDataTyp = Fld.DataTyp
            mKeyObj = CType(c, TextBox)
        End If

        Fld.Obj = c
        Me.Fld.Add(Fld)

    End Sub

    ''' <summary>
    ''' Returns the key condition that completes SelectSQL. MFirst and MLast pick the key by MIN or
    ''' MAX with the mask-class filter Insert2. MNext and MPrev take the nearest key above or below
    ''' through ORDER BY combined with the TOP 1 of SelectSQL, and mExact matches the key. Before
    ''' the key goes in, MNext in class 0 reads '&gt; {$} ORDER BY T.K;'.
    ''' </summary>
    Private Function MakeMoveString(ByVal Art As MMove) As String
        Dim Rt As String
        Dim Temp As New Text.StringBuilder(128)
        With Temp
            Select Case Art
                Case MMove.MFirst
                    .Append("IN (SELECT MIN(")
                    .Append(mTabelle)
                    .Append(".")
                    .Append(mKeyFeld)
                    .Append(") AS X FROM ")
                    .Append(mTabelle)
                    .Append(Insert2)
                    .Append(");")
                Case MMove.MLast
                    .Append("IN (SELECT MAX(")
                    .Append(mTabelle)
                    .Append(".")
                    .Append(mKeyFeld)
                    .Append(") AS X FROM ")
                    .Append(mTabelle)
                    .Append(Insert2)
                    .Append(");")
                Case MMove.MNext
                    .Append("> {$} ")
                    .Append(Insert1)
                    .Append(" ORDER BY ")
                    .Append(mTabelle)
                    .Append(".")
                    .Append(mKeyFeld)
                    .Append(";")
                Case MMove.MPrev
                    .Append("< {$} ")
                    .Append(Insert1)
                    .Append(" ORDER BY ")
                    .Append(mTabelle)
                    .Append(".")
                    .Append(mKeyFeld)
                    .Append(" DESC;")
                Case MMove.mExact
                    .Append("= {$} ")
                    .Append(";")
            End Select
        End With

        ' Only the comparisons contain {$}; in mask class 1 Fl.ImplantSQL gets mCID &
        ' mAktuellerKey, because keys are saved with that prefix by KonvertToObjectTyp.
        If Art = MMove.MFirst Or Art = MMove.MLast Then
            Rt = Temp.ToString
        Else
            If mMaskenklasse = 1 Then
                Rt = Fl.ImplantSQL(Temp.ToString, mCID & mAktuellerKey)
            Else
                Rt = Fl.ImplantSQL(Temp.ToString, mAktuellerKey)
            End If
        End If
        Return Rt
    End Function

#End Region

#Region "TestString"

    ''' <summary>
    ''' Concatenates the current values of all SQL fields in Fld order. With Leer True it empties
    ''' them first: check boxes off, date pickers set to Cnf.Arbeitsdatum. FillDisplay builds
    ''' mFillTestString from the same control properties in the same order, so an untouched record
    ''' yields the same string and IsDatenGeaendert sees no change.
    ''' </summary>
    Private Function MachTestString(ByVal Leer As Boolean) As String
        Dim TestString As New Text.StringBuilder(256)
        Dim Fld As FldObjecte
        With TestString
            For Each Fld In Me.Fld
                If Fld.FldTyp < 90 Then
                    If TypeOf Fld.Obj Is TextBox Then
                        Dim Dat As TextBox = CType(Fld.Obj, TextBox)
                        If Leer Then Dat.Text = ""
                        .Append(Dat.Text)
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is UniNum.UniDate Then
                        Dim Dat As UniNum.UniDate = CType(Fld.Obj, UniNum.UniDate)
                        If Leer Then Dat.Text = ""
                        .Append(Dat.Text)
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is UniNum.UniNum Then
                        Dim Dat As UniNum.UniNum = CType(Fld.Obj, UniNum.UniNum)
                        If Leer Then Dat.Text = ""
                        .Append(Dat.Text)
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is ComboBox Then
                        Dim Dat As ComboBox = CType(Fld.Obj, ComboBox)
                        If Leer Then Dat.Text = ""
                        .Append(Dat.Text)
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is Label Then
                        Dim Dat As Label = CType(Fld.Obj, Label)
                        If Leer Then Dat.Text = ""
                        .Append(Dat.Text)
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is CheckBox Then
                        Dim Dat As CheckBox = CType(Fld.Obj, CheckBox)
                        If Leer Then Dat.Checked = False
                        .Append(CStr(Dat.Checked))
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is RadioButton Then
                        Dim Dat As RadioButton = CType(Fld.Obj, RadioButton)
                        If Leer Then Dat.Checked = False
                        .Append(CStr(Dat.Checked))
                        Dat = Nothing
                    ElseIf TypeOf Fld.Obj Is DateTimePicker Then
                        Dim Dat As DateTimePicker = CType(Fld.Obj, DateTimePicker)
                        If Leer Then Dat.Value = Cnf.Arbeitsdatum
                        .Append(CStr(Dat.Value))
                        Dat = Nothing
                    End If
                End If
            Next
        End With

        Return TestString.ToString
    End Function

#End Region

#Region "MaskOperations"

    ''' <summary>
    ''' BeendenLaeuft is cleared before Close, so the Beenden call from the Closing handler runs
    ''' through. mBeendenGetestet, set first, makes that pass skip the unsaved-data question.
    ''' </summary>
    Private Function Beenden() As Boolean

        Static BeendenLaeuft As Boolean

        Dim Ret As Boolean = False
        If BeendenLaeuft Then Return Ret

        BeendenLaeuft = True
        ' With a key present, closing depends on IsDatenGeaendert; when it returns False the form
        ' stays open and Ret remains False. Without a key the mask closes at once without asking.
        If Not Fl.IsLeerStr(mKeyObj.Text) Then
            If IsDatenGeaendert() Then
                BeendenLaeuft = False
                SatzFreigeben()
                mBeendenGetestet = True
                mFenster.Close()
                mFenster.Dispose()
                Ret = True
            End If
        Else
            BeendenLaeuft = False
            mKeyObj.Text = "" 'wegen "Anforderungen" löschen!
            SatzFreigeben()
            mFenster.Close()
            mFenster.Dispose()
            Ret = True
        End If
        BeendenLaeuft = False
        Return Ret
    End Function

    ''' <summary>
    ''' Returns True when the caller may leave the current record; an empty key always passes. In
    ''' edit or new mode a changed snapshot brings up Mel.Message(8): result 1 saves and continues,
    ''' 3 stays (False), and any other result continues without saving. Unchanged data is still
    ''' saved when Zwangsspeichern is set. Outside both modes nothing is asked.
    ''' </summary>
    Private Function IsDatenGeaendert() As Boolean
        'Testen ob Daten sich verändert haben bzw. gespeichert werden sollen. 
        Static PruefungLaeuft As Boolean
        ' A nested call during a running check ends here with False, the Boolean default, so the
        ' nested caller does not proceed.
        If PruefungLaeuft Then Exit Function

        PruefungLaeuft = True : Dim edit As Boolean = True

        If mKeyObj.Text <> "" Then
            Dim Ergebnis As Integer
            If mBeendenGetestet = True Then
                edit = True
            Else
                If mEditMode = True Or mNewMode = True Then
                    If mRettTeststring <> MachTestString(False) Then  ' Daten wurden verändert
                        Ergebnis = Mel.Message(8)
                        If Ergebnis = 1 Then
                            SpeichernMC()
                            edit = True
                        ElseIf Ergebnis = 3 Then
                            edit = False
                        End If
                    ElseIf mZwangsspeichern = True Then
                        SpeichernMC()
                        edit = True
                    End If
                Else
                    edit = True
                End If
            End If
        End If
        PruefungLaeuft = False : Return edit

    End Function

    ''' <summary>
    ''' Switches to view mode after FillDisplay has filled the controls. It releases the lock,
    ''' disables the tab pages, takes the loaded key as mAktuellerKey and the loaded values as the
    ''' snapshot, and enables all buttons but Save. Call it only after a successful FillDisplay,
    ''' since the snapshot comes from mFillTestString.
    ''' </summary>
    Private Sub Display()

        SatzFreigeben()
        mEditMode = False
        mNewMode = False
        TabInit(True)

        mAktuellerKey = mKeyObj.Text.Trim
        mRettTeststring = mFillTestString

        With mStatusbar
            .Panels(0).Text = mAktuellerKey
            .Panels(1).Text = Txa(1)
        End With
        With mToolStrip
            .Items(mSaveButton).Enabled = False
            .Items(mEditButton).Enabled = True
            .Items(mNewButton).Enabled = True
            .Items(mDelButton).Enabled = True
        End With
        RaiseEvent IsShow()
    End Sub

    ''' <summary>
    ''' Edit mode requires the record lock; when SatztSperren returns False, for an empty key or a
    ''' refused DarfIch, nothing changes.
    ''' </summary>
    Private Sub Edit()
        If mNotEdit Then Exit Sub
        If Not mEditMode Then
            If SatztSperren() Then
                TabInit(False)
                mEditMode = True

                With mToolStrip
                    .Items(mDelButton).Enabled = False
                    .Items(mSaveButton).Enabled = True
                    .Items(mNewButton).Enabled = False
                    .Items(mEditButton).Enabled = False
                    mStatusbar.Panels(1).Text = Txa(2)
                End With

                RaiseEvent IsEdit()
            End If
        End If
    End Sub

    Private Sub NeuerEintrag(Optional ByVal DatenErhalten As Boolean = False)
        'Ablauf:
        'Bei NICHT einstiegssating ist damit die alte Semaphore noch gesetzt!

        'DatenErhalten=True kopiert den Inhalt in die Neuen Felder, ist z.B. für FirmaStamm interresant.

        If mNotNew Then Exit Sub

        SatzFreigeben()
        RaiseEvent VorNeu()

        ' With DatenErhalten the kept values become the snapshot, so copied values count as
        ' unchanged; otherwise the cleared state is the snapshot. Clearing the key box first means
        ' the SatzFreigeben above has already released the previous record's lock.
        If DatenErhalten Then
            mKeyObj.Text = ""
            mRettTeststring = MachTestString(False)
        Else
            mRettTeststring = MachTestString(True)
        End If
        mAktuellerKey = ""

        mNewMode = True

        With mToolStrip
            .Items(mDelButton).Enabled = False
            .Items(mSaveButton).Enabled = True
            .Items(mEditButton).Enabled = False
            With mStatusbar
                .Panels(1).Text = Txa(3)
                .Panels(0).Text = ""
            End With
        End With

        TabInit(False)
        mKeyObj.Focus()
        RaiseEvent Neu()

    End Sub

    ''' <summary>
    ''' Returns False only when a VorDelete handler cancels; with NotDel or an empty key it returns
    ''' True without running any statement. The key gets the mCID prefix in mask class 1, as it was
    ''' saved, and TriggerTest(True) then clears or deletes dependent rows.
    ''' </summary>
    Private Function Delete() As Boolean
        Dim Del As Boolean
        Del = True
        If mNotDel Then Return Del
        Dim DelString As String
        Dim Cancel As Boolean = False
        RaiseEvent VorDelete(Cancel)
        If Not Cancel Then
            If mKeyObj.Text.Trim > "" Then
                If Maskenklasse = 1 Then
                    DelString = Fl.ImplantSQL(DeleteSQL, mCID & mKeyObj.Text)
                Else
                    DelString = Fl.ImplantSQL(DeleteSQL, mKeyObj.Text)
                End If
                Con.ExecuteNQ(DelString)
                TriggerTest(True)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Stammdaten gelöscht:") & mTabelle & " / " & mKeyObj.Text, 0, "", 0)
                RaiseEvent Deleted()
            End If
        Else
            Del = False
        End If
        Return Del
    End Function

    ''' <summary>
    ''' Writes the form to the database: INSERT in new mode, UPDATE in edit mode. It then stores new
    ''' combo values, raises KeyChange and Saved, and reloads the record unless the form is closing.
    ''' Static InArb blocks a nested save and is reset on every exit path taken after it is set.
    ''' </summary>
    Private Sub SpeichernMC()
        Static InArb As Boolean
        If Fl.IsLeerStr(mKeyObj.Text) Then Exit Sub
        If InArb Then Exit Sub
        InArb = True
        If mNotNew Then If mNotEdit Then InArb = False : Exit Sub

        Dim Cancel As Boolean = False
        Dim KeyChanged As Boolean = False
        ' A SaveTest handler can veto by setting Cancel; the mask then shows Mel.Message(20) and
        ' stays in its mode.
        RaiseEvent SaveTest(Cancel)
        If Cancel Then Mel.Message(20) : InArb = False : Exit Sub

        Dim SaveS As String = ""
        If Fl.IsLeerStr(mKeyObj.Text) Then
            mKeyObj.Text = ""
            Mel.Message(25)
            InArb = False : Exit Sub
        ElseIf mNewMode = True Then
            mKeyObj.Text = mKeyObj.Text.Trim
            If TestKeyVorhanden() Then
                Mel.Variablele_1 = mKeyObj.Text
                Mel.Message(6)
                InArb = False : Exit Sub
            Else
                SaveS = InsertSQL
            End If
        ElseIf mEditMode = True Then
            ' A changed key in edit mode, compared ignoring case so 'abc' against 'ABC' counts as
            ' unchanged, needs MessageReturn.YES from Mel.Message(26); otherwise the old key is
            ' restored. On confirmation the old key's lock is released and the new key is checked
            ' for duplicates.
            If mAktuellerKey > "" Then
                If mAktuellerKey.ToUpper <> mKeyObj.Text.ToUpper Then
                    Mel.Variablele_1 = mAktuellerKey.ToUpper.Trim
                    Mel.Variablele_2 = mKeyObj.Text.ToUpper.Trim
                    If Mel.Message(26) <> MessageReturn.YES Then
                        mKeyObj.Text = mAktuellerKey
                        InArb = False : Exit Sub
                    Else
                        SatzFreigeben(mAktuellerKey)
                        If TestKeyVorhanden() Then
                            Mel.Variablele_1 = mKeyObj.Text
                            Mel.Message(6)
                            mKeyObj.Text = mAktuellerKey
                            InArb = False : Exit Sub
                        Else
                            KeyChanged = True
                        End If
                    End If
                End If
                SaveS = UpdateSQL
            Else
                ' In edit mode without a loaded key there is nothing to update, so the save ends.
                InArb = False : Exit Sub
            End If
        End If

        ' If neither mode is set, SaveS stays empty and no record statement runs, but the combo
        ' storage and events below still follow.
        Dim Obj As FldObjecte

        ' Each field below FldTyp 90 fills the next placeholder in the order TagInterpeter wrote
        ' them, so afterwards only the trailing key placeholder (UPDATE) or the CID placeholder
        ' (class 1 INSERT) is left.
        For Each Obj In Fld
            If Obj.FldTyp < 90 Then
                SaveS = KonvertToObjectTyp(Obj, SaveS)
            End If
        Next

        ' Fl.ImplantSQL is given mAktuellerKey, the key as loaded, for the remaining WHERE
        ' placeholder, so a renamed record is still found by its old key while SET writes the new
        ' one; TriggerTest(False) then carries the key change into the TriggerChange tables.
        If mEditMode = True Then
            If mMaskenklasse = 1 Then
                SaveS = Fl.ImplantSQL(SaveS, mCID & mAktuellerKey)
            Else
                SaveS = Fl.ImplantSQL(SaveS, mAktuellerKey)
            End If
            Con.ExecuteNQ(SaveS)
            TriggerTest(False)
            Fl.SchreibArbeitsProtokoll(Mu.TransText("Stammdaten geändert:") & mTabelle & " / " & mAktuellerKey, 0, "", 0)
        ElseIf mNewMode = True Then
            If mMaskenklasse = 1 Then
                SaveS = Fl.ImplantSQL(SaveS, mCID)
            End If

            ' Mask class 2 also links the new record to the current company, inserting
            ' Cnf.Companys_ID and the key into T_Companys after the main row.
            If mMaskenklasse = 2 Then
                Con.ExecuteNQ(SaveS)
                SaveS = cII & mTabelle & "_Companys (Companys_ID, " & mKeyFeld & ") VALUES ({$},{$});"
                SaveS = Fl.ImplantSQL(SaveS, Cnf.Companys_ID, mKeyObj.Text)
                Con.ExecuteNQ(SaveS)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Stammdaten erzeugt:") & mTabelle & " / " & mKeyObj.Text, 0, "", 0)
            Else
                Con.ExecuteNQ(SaveS)
                Fl.SchreibArbeitsProtokoll(Mu.TransText("Stammdaten erzeugt:") & mTabelle & " / " & mKeyObj.Text, 0, "", 0)
            End If
        End If

        SpeicherComboxInhalte()

        If KeyChanged Then RaiseEvent KeyChange(mAktuellerKey, mKeyObj.Text)


        RaiseEvent Saved()

        ' BeendenInarbeit is set by mFenster_Closing; while closing, the reload is skipped and the
        ' flag cleared. Otherwise the saved record is loaded again under its possibly new key, and
        ' Display returns the mask to view mode.
        SatzFreigeben()
        If BeendenInarbeit = False Then
            mAktuellerKey = mKeyObj.Text.Trim
            If FillDisplay(Fld, SelectSQL & MakeMoveString(MMove.mExact)) Then
                Display()
            End If
            TabInit(True)
        Else
            BeendenInarbeit = False
        End If

        InArb = False

    End Sub

    ''' <summary>
    ''' For each FldTyp 30 combo with text, looks the text up in its reference table. If the
    ''' returned value differs ignoring case, it inserts the text there and reloads the list; 'abc'
    ''' is therefore not added when 'ABC' exists. Other combo types never add entries.
    ''' </summary>
    Private Sub SpeicherComboxInhalte()
        Dim Obj As FldObjecte
        For Each Obj In Fld
            If Obj.FldTyp = 30 Then
                Dim wert As String
                Dim SQL As String = ""
                wert = CType(Obj.Obj, ComboBox).Text
                If Not Fl.IsLeerStr(wert) Then
                    Dim tmp As New Text.StringBuilder(100)
                    With tmp
                        .Append("SELECT TOP 1 ")
                        .Append(Obj.RefFld)
                        .Append(" FROM ")
                        .Append(Obj.RefTable)
                        .Append(cWHE)
                        .Append(Obj.RefFld)
                        .Append(" = {")
                        .Append(Obj.DataTyp)
                        .Append("};")
                    End With
                    SQL = Fl.ImplantSQL(tmp.ToString, wert)
                    tmp = Nothing
                    If Con.ExecuteSCString(SQL).ToUpper <> wert.ToUpper Then
                        SQL = ""
                        tmp = New Text.StringBuilder(100)
                        With tmp
                            .Append(cII)
                            .Append(Obj.RefTable)
                            .Append(" (")
                            .Append(Obj.RefFld)
                            .Append(") VALUES ({")
                            .Append(Obj.DataTyp)
                            .Append("});")
                        End With
                        SQL = Fl.ImplantSQL(tmp.ToString, wert)
                        tmp = Nothing

                        Con.ExecuteNQ(SQL)
                        GetCombo(CType(Obj.Obj, ComboBox), Obj.RefTable, Obj.RefFld, Obj.ListTyp, Obj.FldTyp)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the first open placeholder of Sql with one control's value, converted by DataTyp
    ''' through mImplantSQL. Text that is not numeric becomes 0 and text that is not a date becomes
    ''' NULL for the types handled here.
    ''' </summary>
    Private Function KonvertToObjectTyp(ByVal x As FldObjecte, ByVal Sql As String) As String
        Dim SqlReturn As New Text.StringBuilder(Sql)
        If TypeOf x.Obj Is TextBox Then
            Dim r As TextBox = CType(x.Obj, TextBox)
            Dim tmp As String
            Select Case x.DataTyp
                Case "$"
                    tmp = r.Text
                    ' And binds tighter than Or, so this reads (class 1 And key field) Or FldTyp
                    ' 2: the key gets the CID prefix in class 1, and every FldTyp 2 field gets it
                    ' in any class. An empty value stays empty instead of becoming just the CID.
                    If mMaskenklasse = 1 And x.FldTyp = 1 Or x.FldTyp = 2 Then
                        If Not Fl.IsLeerStr(tmp) Then
                            tmp = mCID & r.Text
                        Else
                            tmp = ""
                        End If
                    Else
                        tmp = r.Text
                    End If
                    SqlReturn = mImplantSQL(SqlReturn, tmp)
                Case "#"
                    ' CInt rounds halves to even, so 2.5 is stored as 2 and 3.5 as 4; CSng and
                    ' CDec keep the fraction.
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CInt(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "%"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CSng(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "€"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CDec(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "@", "§"
                    If IsDate(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CDate(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, "NULL")
                    End If
            End Select
            r = Nothing
        ElseIf TypeOf x.Obj Is UniNum.UniDate Then
            Dim r As UniNum.UniDate = CType(x.Obj, UniNum.UniDate)
            Select Case x.DataTyp
                Case "@", "§"
                    If IsDate(r.Text) Then
                        ' Dates before 1 Jan 1900 are written as NULL, matching FillDisplay, which
                        ' leaves a UniDate empty for such dates.
                        If CDate(r.Text) >= CDate("#1/1/1900#") Then
                            SqlReturn = mImplantSQL(SqlReturn, CDate(r.Text))
                        Else
                            SqlReturn = mImplantSQL(SqlReturn, "NULL")
                        End If
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, "NULL")
                    End If
            End Select
            r = Nothing
        ElseIf TypeOf x.Obj Is UniNum.UniNum Then
            Dim r As UniNum.UniNum = CType(x.Obj, UniNum.UniNum)
            Select Case x.DataTyp
                Case "#"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CInt(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "%"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CSng(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "€"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CDec(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If
            End Select
            r = Nothing
        ElseIf TypeOf x.Obj Is ComboBox Then
            Dim r As ComboBox = CType(x.Obj, ComboBox)
            ' Types 21 and 31 store the text with the mCID prefix, which FillDisplay and GetCombo
            ' strip again as two characters; DataTyp is not consulted here.
            If x.FldTyp = 21 Or x.FldTyp = 31 Then
                SqlReturn = mImplantSQL(SqlReturn, mCID & r.Text)
            Else
                SqlReturn = mImplantSQL(SqlReturn, r.Text)
            End If
            r = Nothing
        ElseIf TypeOf x.Obj Is Label Then ' Achtung Create OraDatadase!
            Dim r As Label = CType(x.Obj, Label)
            Select Case x.DataTyp
                Case "$"
                    SqlReturn = mImplantSQL(SqlReturn, r.Text)
                Case "#"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CInt(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If
                Case "%"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CSng(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "€"
                    If IsNumeric(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CDec(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, 0)
                    End If

                Case "@", "§"
                    If IsDate(r.Text) Then
                        SqlReturn = mImplantSQL(SqlReturn, CDate(r.Text))
                    Else
                        SqlReturn = mImplantSQL(SqlReturn, "NULL")
                    End If
            End Select
            r = Nothing
        ElseIf TypeOf x.Obj Is CheckBox Then
            Dim r As CheckBox = CType(x.Obj, CheckBox)
            SqlReturn = mImplantSQL(SqlReturn, r.Checked)
            r = Nothing
        ElseIf TypeOf x.Obj Is RadioButton Then
            Dim r As RadioButton = CType(x.Obj, RadioButton)
            SqlReturn = mImplantSQL(SqlReturn, r.Checked)
            r = Nothing
        ElseIf TypeOf x.Obj Is DateTimePicker Then
            Dim r As DateTimePicker = CType(x.Obj, DateTimePicker)
            SqlReturn = mImplantSQL(SqlReturn, r.Value)
            r = Nothing
        End If
        Return SqlReturn.ToString
    End Function

    ''' <summary>
    ''' Replaces only the first placeholder outside quotes with values(0), editing the passed
    ''' builder in place; KonvertToObjectTyp calls it once per field. Example: for "SET A= {$}, B=
    ''' {#}" and O'Neil, {$} becomes 'O''Neil' with the quote doubled, giving "SET A= 'O''Neil', B=
    ''' {#}"; a next call with 2.5 formatted as 2,5 in the current culture turns {#} into 2.5.
    ''' </summary>
    Private Function mImplantSQL(ByVal Text As System.Text.StringBuilder, ByVal ParamArray values() As Object) As System.Text.StringBuilder

        Dim SqlStringBuilder As System.Text.StringBuilder = Text
        Dim pos As Integer = 1
        Dim EndPos As Integer = 0
        Dim OldSubS As String = ""
        Dim OldSubLenght As Integer = 0
        Dim ReplacementHappened As Boolean = False
        Dim Count As Integer = 0

        Dim SQL As String = SqlStringBuilder.ToString
        EndPos = 0

        ' FindPlaceholder skips quoted text, so a '{' inside an already inserted string value is
        ' not taken for the next placeholder.
        pos = FindPlaceholder(SQL)
        Dim ReturnTemp As New System.Text.StringBuilder

        If pos > 0 Then
            EndPos = InStr(pos, SQL, "}")

            If EndPos > 0 Then
                ' OldSubS is the text between the braces, e.g. '$' for '{$}', and OldSubLenght
                ' adds the two braces, so Remove deletes exactly the placeholder. Placeholder text
                ' without a Case leaves the SQL unchanged.
                OldSubS = Mid(SQL, pos + 1, EndPos - pos - 1)
                OldSubLenght = Len(OldSubS) + 2


                With ReturnTemp
                    Select Case OldSubS
                        Case "$"
                            .Append(values(Count))
                            .Replace("'", "''")
                            .Insert(0, "'")
                            .Append("'")
                            ReplacementHappened = True
                        Case "#", "%", "€"
                            ' Numbers are appended in the current culture and commas turned into
                            ' points, so 1234,5 becomes 1234.5; a value that is not numeric writes
                            ' ERROR into the statement.
                            If IsNumeric(values(Count)) Then
                                .Append(values(Count))
                                .Replace(",", ".")
                            Else
                                .Append("ERROR")
                            End If
                            ReplacementHappened = True
                        ' '§' and '@' differ only in the Boolean passed to Fl.SQLDateTimeTest;
                        ' values that are not dates, including the string NULL from
                        ' KonvertToObjectTyp, become the SQL keyword NULL.
                        Case "§"
                            If IsDate(values(Count)) Then
                                .Append(Fl.SQLDateTimeTest(CDate(values(Count)), False))
                            Else
                                .Append("NULL")
                            End If
                            ReplacementHappened = True
                        Case "@"
                            If IsDate(values(Count)) Then
                                .Append(Fl.SQLDateTimeTest(CDate(values(Count)), True))
                            Else
                                .Append("NULL")
                            End If
                            ReplacementHappened = True
                        Case "!"
                            If CBool(values(Count)) Then
                                If Fl.SQLServer Then .Append("1") Else .Append("-1")
                            Else
                                .Append("0")
                            End If
                            ReplacementHappened = True
                    End Select
                End With

                ' pos is 1-based from FindPlaceholder while StringBuilder offsets are 0-based,
                ' hence pos - 1.
                If ReplacementHappened Then
                    SqlStringBuilder.Remove(pos - 1, OldSubLenght)
                    SqlStringBuilder.Insert(pos - 1, ReturnTemp)
                End If
            End If
        End If
        Return SqlStringBuilder
    End Function

#End Region

    ''' <summary>
    ''' Returns the 1-based position of the first "{" outside single-quoted text, or 0.
    ''' </summary>
    Private Function FindPlaceholder(ByVal SQL As String) As Integer
        Dim InQuote As Boolean = False
        For i As Integer = 0 To SQL.Length - 1
            ' A doubled quote inside a literal toggles twice and leaves the state unchanged, so an
            ' escaped value like 'O''Neil' keeps the scan inside the literal.
            If SQL.Chars(i) = "'"c Then
                InQuote = Not InQuote
            ElseIf SQL.Chars(i) = "{"c And Not InQuote Then
                Return i + 1
            End If
        Next
        Return 0
    End Function

#Region "DeleteTest"

    ''' <summary>
    ''' Returns False and shows Mel.Message(10) when any DeleteTestTabellen table still holds a row
    ''' whose key field equals the current key; the scan stops at the first such table. An empty
    ''' list allows the delete. Here keys get the mCID prefix in mask classes 1 and 2.
    ''' </summary>
    Private Function DeleteTest() As Boolean
        RaiseEvent VorDeleteTest()
        Dim Ret As Boolean = True
        If Not Fl.IsLeerStr(mDeletTestString) Then
            Dim SQL As String
            Dim TestArray() As String
            TestArray = Split(mDeletTestString, cKOM)
            Dim AnzTabellen As Integer = TestArray.GetUpperBound(0)
            Dim i As Integer = 0
            Dim Ergebnis As Integer = 0
            While i <= AnzTabellen
                SQL = "SELECT COUNT(*) AS X FROM " & TestArray(i) & cWHE & mKeyFeld & " = {$};"
                If mMaskenklasse = 0 Then
                    SQL = Fl.ImplantSQL(SQL, mAktuellerKey)
                Else
                    SQL = Fl.ImplantSQL(SQL, mCID & mAktuellerKey)
                End If

                Ergebnis = Con.ExecuteSCInt(SQL)
                If Ergebnis > 0 Then
                    Ret = False : Exit While
                End If
                i = i + 1
            End While
            If Ret = False Then Mel.Message(10)
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Keeps dependent tables in step with the key. After a save (Del False) each TriggerChange
    ''' table receives an UPDATE setting the key column, with the key box value and mAktuellerKey as
    ''' the two values; this runs after every edit save, also with an unchanged key. After a delete,
    ''' TriggerNull tables get an empty key and TriggerDelete tables lose their rows. Only mask
    ''' class 1 adds the CID prefix.
    ''' </summary>
    Private Function TriggerTest(ByVal Del As Boolean) As Boolean
        'Ret As Boolean = False any value is ok..!
        Dim TestArray() As String
        Dim i As Integer = 0
        Dim ChangeString As String = ""
        Dim KeyPfx As String = ""
        If mMaskenklasse = 1 Then KeyPfx = mCID

        If Not Del Then
            ReDim TestArray(-1)
            If TriggerChange.Length > 0 Then
                TestArray = Split(TriggerChange, cKOM)
                Dim AnzTabellen As Integer = TestArray.GetUpperBound(0)

                i = 0
                While i <= AnzTabellen
                    Dim SQL As New Text.StringBuilder(128)
                    SQL.Append("UPDATE ")
                    SQL.Append(TestArray(i))
                    SQL.Append(" SET ")
                    SQL.Append(mKeyFeld)
                    SQL.Append(" = {")
                    SQL.Append(mFldDataTyp)
                    SQL.Append("}  WHERE ")
                    SQL.Append(mKeyFeld)
                    SQL.Append("= {")
                    SQL.Append(mFldDataTyp)
                    SQL.Append("};")


                    ChangeString = Fl.ImplantSQL(SQL.ToString, KeyPfx & mKeyObj.Text, KeyPfx & mAktuellerKey)
                    SQL = Nothing
                    Con.ExecuteNQ(ChangeString)
                    i = i + 1
                End While
            End If

        Else
            ReDim TestArray(-1)
            If TriggerNull.Length > 0 Then
                TestArray = Split(TriggerNull, cKOM)
                Dim AnzTabellen As Integer = TestArray.GetUpperBound(0)

                i = 0
                While i <= AnzTabellen
                    Dim SQL As New Text.StringBuilder(128)
                    SQL.Append("UPDATE ")
                    SQL.Append(TestArray(i))
                    SQL.Append(" SET ")
                    SQL.Append(mKeyFeld)
                    SQL.Append(" = {")
                    SQL.Append(mFldDataTyp)
                    SQL.Append("}  WHERE ")
                    SQL.Append(mKeyFeld)
                    SQL.Append("= {")
                    SQL.Append(mFldDataTyp)
                    SQL.Append("};")


                    ChangeString = Fl.ImplantSQL(SQL.ToString, "", KeyPfx & mAktuellerKey)
                    SQL = Nothing
                    Con.ExecuteNQ(ChangeString)
                    i = i + 1
                End While
            End If
            If TriggerDelete.Length > 0 Then
                TestArray = Split(TriggerDelete, cKOM)
                Dim AnzTabellen As Integer = TestArray.GetUpperBound(0)

                i = 0
                While i <= AnzTabellen
                    Dim SQL As New Text.StringBuilder(128)
                    SQL.Append("DELETE FROM ")
                    SQL.Append(TestArray(i))
                    SQL.Append(cWHE)
                    SQL.Append(mKeyFeld)
                    SQL.Append("= {")
                    SQL.Append(mFldDataTyp)
                    SQL.Append("};")


                    ChangeString = Fl.ImplantSQL(SQL.ToString, KeyPfx & mAktuellerKey)
                    SQL = Nothing
                    Con.ExecuteNQ(ChangeString)
                    i = i + 1
                End While
            End If
        End If
    End Function

#End Region

#Region "ToolStrip"

    ''' <summary>
    ''' Routes every tool-strip button through its Tag string, the same command names KeyControl
    ''' uses.
    ''' </summary>
    Private Sub ToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim tmp As String = ""
        tmp = CStr(CType(sender, ToolStripButton).Tag)
        ButtonKlick(tmp)
    End Sub

    ''' <summary>
    ''' An empty key cancels validation, so focus cannot leave the key box until a key is typed;
    ''' Mel.Message(25) appears each time.
    ''' </summary>
    Private Sub mKeyObj_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mKeyObj.Validating
        If Fl.IsLeerStr(mKeyObj.Text) Then e.Cancel = True : Mel.Message(25)
    End Sub

    ''' <summary>
    ''' Builds the button bar in a fixed order and records positions in mEditButton, mNewButton,
    ''' mSaveButton and mDelButton, which Display, Edit and NeuerEintrag use as indexes into Items.
    ''' SingleMask leaves only Edit, Save and Beenden; SuchButton adds Search after the navigation
    ''' buttons. Each button's Tag is its ButtonKlick command.
    ''' </summary>
    Private Sub ToolStripInit()

        ' Txa(1) to Txa(3) are the texts for view, edit and new mode shown in status panel 1.
        ReDim Txa(3)
        Txa(1) = Mu.TransText("Anschauen")
        Txa(2) = Mu.TransText("Bearbeiten")
        Txa(3) = Mu.TransText("Neuer Datensatz")

        With mToolStrip
            .BackColor = lay.BackColor2Tool
            .ForeColor = lay.ForeColorTool
            .ImageList = ImLi
            .Stretch = True
            .LayoutStyle = ToolStripLayoutStyle.StackWithOverflow
            .ImageScalingSize = New Drawing.Size(35, 35)
            ' This second assignment of LayoutStyle is the one in effect.
            .LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            .GripStyle = ToolStripGripStyle.Hidden

            Dim tsbEdit As New ToolStripButton()
            tsbEdit.TextImageRelation = TextImageRelation.ImageAboveText
            tsbEdit.Tag = "edit"
            tsbEdit.Text = "&Edit"
            tsbEdit.ToolTipText = "Den Datensatz bearbeiten. [F5]"
            tsbEdit.ImageIndex = 0
            AddHandler tsbEdit.Click, AddressOf ToolStripButton_Click
            mToolStrip.Items.Add(tsbEdit)
            mEditButton = 0

            If Not mSingleMask Then
                Dim tsbNew As New ToolStripButton
                tsbNew.TextImageRelation = TextImageRelation.ImageAboveText
                tsbNew.Tag = "neu"
                tsbNew.Text = "&Neu Leer"
                tsbNew.ToolTipText = "Einen neuen Datensatz anlegen. [F6] + [Alt] Datensatz kopieren."
                tsbNew.ImageIndex = 1
                AddHandler tsbNew.Click, AddressOf ToolStripButton_Click
                .Items.Add(tsbNew)
                mNewButton = 1
            End If

            Dim tsbSave As New ToolStripButton
            tsbSave.TextImageRelation = TextImageRelation.ImageAboveText
            tsbSave.Tag = "save"
            tsbSave.Text = "&Speichern"
            tsbSave.ToolTipText = "Datensatz speichern [F12]"
            tsbSave.ImageIndex = 2
            AddHandler tsbSave.Click, AddressOf ToolStripButton_Click
            mToolStrip.Items.Add(tsbSave)
            ' Save sits at index 2 after Edit and New, or at 1 when New is absent.
            If Not mSingleMask Then
                mSaveButton = 2
            Else
                mSaveButton = 1
            End If


            If Not mSingleMask Then
                Dim tsbDel As New ToolStripButton
                tsbDel.TextImageRelation = TextImageRelation.ImageAboveText
                tsbDel.Tag = "del"
                tsbDel.Text = "&Löschen"
                tsbDel.ToolTipText = "Datensatz löschen [F7]"
                tsbDel.ImageIndex = 3
                AddHandler tsbDel.Click, AddressOf ToolStripButton_Click
                mToolStrip.Items.Add(tsbDel)
                If Not mSingleMask Then
                    mDelButton = 3
                Else
                    mDelButton = 3
                End If


                Dim Sep1 As New ToolStripSeparator
                mToolStrip.Items.Add(Sep1)


                Dim tsbEndelinks As New ToolStripButton
                tsbEndelinks.TextImageRelation = TextImageRelation.ImageAboveText
                tsbEndelinks.Tag = "endelinks"
                tsbEndelinks.Text = "Anfang"
                tsbEndelinks.ToolTipText = "Gehe zum ersten Datensatz der Datei. [Bild oben]"
                tsbEndelinks.ImageIndex = 4
                AddHandler tsbEndelinks.Click, AddressOf ToolStripButton_Click
                mToolStrip.Items.Add(tsbEndelinks)

                Dim tsbLinks As New ToolStripButton
                tsbLinks.TextImageRelation = TextImageRelation.ImageAboveText
                tsbLinks.Tag = "links"
                tsbLinks.Text = "&Rück"
                tsbLinks.ToolTipText = "Vorherigen Datensatz anzeigen. [F3]"
                tsbLinks.ImageIndex = 5
                AddHandler tsbLinks.Click, AddressOf ToolStripButton_Click
                mToolStrip.Items.Add(tsbLinks)

                Dim tsbRechts As New ToolStripButton
                tsbRechts.TextImageRelation = TextImageRelation.ImageAboveText
                tsbRechts.Tag = "rechts"
                tsbRechts.Text = "&Vor"
                tsbRechts.ToolTipText = "Nächsten Datensatz anzeigen. [F4]"
                tsbRechts.ImageIndex = 6
                AddHandler tsbRechts.Click, AddressOf ToolStripButton_Click
                mToolStrip.Items.Add(tsbRechts)

                Dim tsbEndeRechts As New ToolStripButton
                tsbEndeRechts.TextImageRelation = TextImageRelation.ImageAboveText
                tsbEndeRechts.Tag = "enderechts"
                tsbEndeRechts.Text = "Ende"
                tsbEndeRechts.ToolTipText = "Gehe zum letzten Datensatz der Datei. [Bild unten]"
                tsbEndeRechts.ImageIndex = 7
                AddHandler tsbEndeRechts.Click, AddressOf ToolStripButton_Click
                mToolStrip.Items.Add(tsbEndeRechts)


                ' The search button exists only when SuchButton was set before Init and the mask
                ' is not single.
                If mSuchButton = True Then
                    Dim Sep2 As New ToolStripSeparator
                    mToolStrip.Items.Add(Sep2)


                    Dim tsbSuchen As New ToolStripButton
                    tsbSuchen.TextImageRelation = TextImageRelation.ImageAboveText
                    tsbSuchen.Tag = "such"
                    tsbSuchen.Text = "S&uchen"
                    tsbSuchen.ToolTipText = "Einen Datensatz suchen. [F2]"
                    tsbSuchen.ImageIndex = 8
                    AddHandler tsbSuchen.Click, AddressOf ToolStripButton_Click
                    mToolStrip.Items.Add(tsbSuchen)
                End If
                Dim Sep3 As New ToolStripSeparator
                mToolStrip.Items.Add(Sep3)
            End If


            Dim tsbEnde As New ToolStripButton
            tsbEnde.TextImageRelation = TextImageRelation.ImageAboveText
            tsbEnde.Tag = "ende"
            tsbEnde.Text = "&Beenden"
            tsbEnde.ToolTipText = "Beendet die Arbeit und schliesst das Fenster. [ESC]"
            tsbEnde.ImageIndex = 9
            AddHandler tsbEnde.Click, AddressOf ToolStripButton_Click
            mToolStrip.Items.Add(tsbEnde)
        End With
    End Sub

#End Region

#Region "StatusBar"

    ''' <summary>
    ''' Panel 0 stretches and shows the current key; panel 1 is fixed at 100 pixels and shows the
    ''' mode text from Txa.
    ''' </summary>
    Private Sub StatusbarInit()
        Dim StPanel1 As New StatusBarPanel
        Dim StPanel2 As New StatusBarPanel

        StPanel1.AutoSize = StatusBarPanelAutoSize.Spring

        StPanel2.AutoSize = StatusBarPanelAutoSize.None
        StPanel2.Width = 100

        mStatusbar.Panels.Add(StPanel1)
        mStatusbar.Panels.Add(StPanel2)
        mStatusbar.ShowPanels = True
    End Sub

#End Region

#Region "TabPage"

    Private Sub TabInit(ByVal Sperre As Boolean)
        ' Methode um TabPages zu sperren
        ' übergabeparameter TRUE bedeutet Sperre! False bedeutet edit / save / new

        Dim TabP As TabPage
        ' Disabling a TabPage also disables every control on it, so view mode makes the whole mask
        ' read-only.
        For Each TabP In mTabControl.TabPages
            If Sperre Then
                TabP.Enabled = False
            Else
                TabP.Enabled = True
            End If
        Next

    End Sub

#End Region

#Region "FillDisplay"

    ''' <summary>
    ''' Runs SQL and writes the returned row into the controls of Fld, column i for the i-th field
    ''' below FldTyp 90, while collecting the shown values into mFillTestString. Returns False and
    ''' empties that string when no row comes back, leaving the controls as they were. Callers pass
    ''' SelectSQL plus a MakeMoveString suffix, whose TOP 1 yields at most one row.
    ''' </summary>
    Friend Function FillDisplay(ByVal Fld As ArrayList, ByVal SQL As String) As Boolean
        '' Aus dem Statement wird ein Rückgabestring gemacht, der in einem Rutsch
        '' dem aktulaisieren des Feldes vergliechen wird. So gibt es kein Löschen
        '' durch einen Save aufgrund wechsels.
        ' Gibt"true" bei erfolg zurück

        mDisplayInAktion = True
        Dim Ret As Boolean
        Dim Fldd As FldObjecte
        Dim i As Integer = 0
        Dim Rett As New Text.StringBuilder(256)


        Dim Reader As OleDb.OleDbDataReader = Con.ReaderRead(SQL)
        Dim xxx As Boolean = False
        ' xxx records that at least one row was read, which decides the result below.
        While Reader.Read
            xxx = True
            For Each Fldd In Fld
                If Fldd.FldTyp < 90 Then
                    If TypeOf Fldd.Obj Is TextBox Then
                        Dim Feld As TextBox = CType(Fldd.Obj, TextBox)
                        If Fldd.DataTyp = "$" Then
                            Dim tempString As String = Fl.GetString(i, Reader)
                            ' Same grouping as in KonvertToObjectTyp: for (class 1 And key) Or
                            ' FldTyp 2 the first two characters are dropped, undoing the prefix
                            ' added on save; 'XYabc' shows as 'abc', and a value shorter than two
                            ' characters shows empty.
                            If mMaskenklasse = 1 And Fldd.FldTyp = 1 Or Fldd.FldTyp = 2 Then
                                If tempString.Length >= 2 Then
                                    Feld.Text = tempString.Substring(2)
                                Else
                                    Feld.Text = ""
                                End If
                            Else
                                Feld.Text = tempString
                            End If
                        ElseIf Fldd.DataTyp = "@" Or Fldd.DataTyp = "§" Then
                            ' Only dates after 1 Jan 1900 are shown in text boxes; earlier or
                            ' missing dates leave the box empty.
                            If Fl.GetDate(i, Reader) > CDate("#01/01/1900#") Then
                                Feld.Text = CType(Fl.GetDate(i, Reader), String)
                            Else
                                Feld.Text = ""
                            End If
                        ElseIf Fldd.DataTyp = "#" Then
                            Feld.Text = CType(Fl.GetInt(i, Reader), String)
                        ElseIf Fldd.DataTyp = "%" Then
                            Feld.Text = CType(Fl.GetSng(i, Reader), String)
                        ElseIf Fldd.DataTyp = "€" Then
                            Feld.Text = Format(CType(Fl.GetDec(i, Reader), String), "Currency")
                        End If
                        Rett.Append(Feld.Text)
                        Fldd.Obj = Feld
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is UniNum.UniDate Then
                        Dim Feld As UniNum.UniDate = CType(Fldd.Obj, UniNum.UniDate)
                        Dim Datte As Date = Fl.GetDate(i, Reader)
                        If Datte >= CDate("#1/1/1900#") Then
                            If Fldd.DataTyp = "@" Or Fldd.DataTyp = "§" Then
                                Feld.Value = Datte
                            End If
                        Else
                            If Fldd.DataTyp = "@" Or Fldd.DataTyp = "§" Then
                                Feld.Text = ""
                            End If
                        End If
                        Rett.Append(Feld.Text)
                        Fldd.Obj = Feld
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is UniNum.UniNum Then
                        Dim Feld As UniNum.UniNum = CType(Fldd.Obj, UniNum.UniNum)
                        If Fldd.DataTyp = "#" Then
                            Feld.Value = CType(Fl.GetInt(i, Reader), Double)
                        ElseIf Fldd.DataTyp = "%" Then
                            Feld.Value = CType(Fl.GetSng(i, Reader), Double)
                        ElseIf Fldd.DataTyp = "€" Then
                            Feld.Value = CType(Fl.GetDec(i, Reader), Double)
                        End If
                        Rett.Append(Feld.Text)
                        Fldd.Obj = Feld
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is ComboBox Then
                        Dim Feld As ComboBox = CType(Fldd.Obj, ComboBox)
                        If Fldd.FldTyp = 21 Or Fldd.FldTyp = 31 Then
                            Feld.Text = Mid(Fl.GetString(i, Reader), 3)
                        Else
                            Feld.Text = Fl.GetString(i, Reader)
                        End If
                        Rett.Append(Feld.Text)
                        Fldd.Obj = Feld.Text
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is Label Then
                        Dim Feld As Label = CType(Fldd.Obj, Label)
                        Feld.Text = Fl.GetString(i, Reader)
                        Rett.Append(Feld.Text)
                        Fldd.Obj = Feld
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is CheckBox Then
                        Dim Feld As CheckBox = CType(Fldd.Obj, CheckBox)
                        Feld.Checked = Fl.GetBool(i, Reader)
                        Rett.Append(CStr(Feld.Checked))
                        Fldd.Obj = Feld
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is RadioButton Then
                        Dim Feld As RadioButton = CType(Fldd.Obj, RadioButton)
                        Feld.Checked = Fl.GetBool(i, Reader)
                        Rett.Append(CStr(Feld.Checked))
                        Fldd.Obj = Feld
                        Feld = Nothing
                    ElseIf TypeOf Fldd.Obj Is DateTimePicker Then
                        Dim Feld As DateTimePicker = CType(Fldd.Obj, DateTimePicker)
                        Feld.Value = Fl.GetDate(i, Reader)
                        Rett.Append(CStr(Feld.Value))
                        Fldd.Obj = Feld
                        Feld = Nothing
                    End If

                    ' i advances only for SQL fields, keeping it in step with the SELECT column
                    ' order.
                    i = i + 1
                End If
            Next
        End While
        Con.ReaderClos(Reader)

        mDisplayInAktion = False
        If xxx Then
            mFillTestString = Rett.ToString
            Ret = True
        Else
            mFillTestString = ""
            Ret = False
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Reloads a combo's items from Tabelle.Feld: all rows for FldTyp 20 and 30, rows of the
    ''' current CID for 21 and 31 with their first two characters dropped. A blank first item is
    ''' added for ListTyp 0 or 1 (DropDownStyle Simple or DropDown), so those combos can be left
    ''' empty; DropDownList combos get none.
    ''' </summary>
    Friend Sub GetCombo(ByVal Combo As ComboBox, ByVal Tabelle As String, ByVal Feld As String, ByVal ListTyp As Integer, ByVal FldTyp As Integer)
        Dim s As String = ""
        Dim TempStr As String = ""
        If FldTyp = 20 Or FldTyp = 30 Then
            s = "SELECT " & Feld & " FROM " & Tabelle & ";"
        ElseIf FldTyp = 21 Or FldTyp = 31 Then
            s = "SELECT " & Feld & " FROM " & Tabelle & " WHERE CID = '" & mCID & "';"
        End If

        Combo.Items.Clear()
        If ListTyp < 2 Then Combo.Items.Add("")

        Dim reader As OleDb.OleDbDataReader = Con.ReaderRead(s)
        While reader.Read
            TempStr = Fl.GetString(0, reader)
            If FldTyp = 21 Or FldTyp = 31 Then
                Combo.Items.Add(Mid(TempStr, 3))
            Else
                Combo.Items.Add(TempStr)
            End If
        End While
        Con.ReaderClos(reader)

    End Sub

    ''' <summary>
    ''' Returns True when at least one row already uses the trimmed key from the key box, with the
    ''' mCID prefix in mask class 1; SpeichernMC calls it before inserts and key renames.
    ''' </summary>
    Private Function TestKeyVorhanden() As Boolean
        Dim Ret As Boolean
        Dim SQL As New Text.StringBuilder(128)
        SQL.Append("SELECT COUNT(")
        SQL.Append(mKeyFeld)
        SQL.Append(") AS AnzSatz FROM ")
        SQL.Append(mTabelle)
        SQL.Append(cWHE)
        SQL.Append(mKeyFeld)
        SQL.Append(" = {$};")
        Dim TestKey As String
        If mMaskenklasse = 1 Then
            TestKey = mCID & mKeyObj.Text.Trim
        Else
            TestKey = mKeyObj.Text.Trim
        End If
        If Con.ExecuteSCInt(Fl.ImplantSQL(SQL.ToString, TestKey)) = 0 Then
            Ret = False
        Else
            Ret = True
        End If
        Return Ret
    End Function

#End Region

#Region "Sonstige"

    ''' <summary>
    ''' Releasing any key ends copy mode, so mCoppy is True only while Alt is held.
    ''' </summary>
    Private Sub mFenster_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mFenster.KeyUp
        mCoppy = False
    End Sub

    ''' <summary>
    ''' With KeyPreview on, keys of the form pass here first. Ctrl+Alt+L calls Mu.ViewFormControl at
    ''' the mouse position, Alt+F6 starts a new entry that keeps the current values, and any other
    ''' Alt combination only arms copy mode for a following click on New. All other keys go to
    ''' KeyControl.
    ''' </summary>
    Private Sub mFenster_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mFenster.KeyDown
        If e.Alt And e.Control And e.KeyCode = Keys.L Then
            Mu.ViewFormControl(mFenster, Control.MousePosition.X, Control.MousePosition.Y)
        ElseIf e.Alt And e.KeyCode = Keys.F6 Then
            mCoppy = True : KeyControl(e)
        ElseIf e.Alt Then
            mCoppy = True
        Else
            KeyControl(e)
        End If
    End Sub

    ''' <summary>
    ''' Releases the lock on the key shown in the key box, only when this mask set one; mask class 0
    ''' uses the plain key and other classes the mCID-prefixed key, matching SatztSperren.
    ''' </summary>
    Private Sub SatzFreigeben()
        If Not Fl.IsLeerStr(mKeyObj.Text) And mSperreGesetzt Then
            Dim KeySperr As String
            If mMaskenklasse = 0 Then
                KeySperr = mKeyObj.Text
            Else
                KeySperr = mCID & mKeyObj.Text
            End If

            cSperr.Freigeben("MASKCTRL", mTabelle, KeySperr)
            mSperreGesetzt = False
        End If
    End Sub

    ''' <summary>
    ''' Same for an explicit key, for the cases where the key box may no longer hold the locked key.
    ''' </summary>
    Private Sub SatzFreigeben(ByVal Key As String)
        If Not Fl.IsLeerStr(Key) And mSperreGesetzt Then
            Dim KeySperr As String
            If mMaskenklasse = 0 Then
                KeySperr = Key
            Else
                KeySperr = mCID & Key
            End If

            cSperr.Freigeben("MASKCTRL", mTabelle, KeySperr)
            mSperreGesetzt = False
        End If
    End Sub

    ''' <summary>
    ''' Locks the record in the key box through cSperr under 'MASKCTRL' and the table name. Returns
    ''' False with an empty key or when DarfIch returns False. On success mSperreGesetzt is set so
    ''' the SatzFreigeben overloads release the lock later.
    ''' </summary>
    Private Function SatztSperren() As Boolean
        ' zum testen: Der Key muß eingegeben sein und es muß eine Verbindung zur Datenbank bestehen.
        Dim bDatensatzErfasst As Boolean
        If Not Fl.IsLeerStr(mKeyObj.Text) Then

            Dim KeySperr As String
            If mMaskenklasse = 0 Then
                KeySperr = mKeyObj.Text
            Else
                KeySperr = mCID & mKeyObj.Text
            End If


            If cSperr.DarfIch("MASKCTRL", mTabelle, KeySperr, True) Then
                mSperreGesetzt = True : bDatensatzErfasst = True
            Else
                bDatensatzErfasst = False
            End If
        End If
        Return bDatensatzErfasst
    End Function

    ''' <summary>
    ''' Calls Focus on the tool strip; if that returns False, the form is focused first and the tool
    ''' strip tried again.
    ''' </summary>
    Private Sub mToolStrip_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles mToolStrip.MouseHover
        If mToolStrip.Focus = False Then
            mFenster.Focus()
            mToolStrip.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Lets the owning form switch to edit mode under the same NotEdit and lock rules as the Edit
    ''' button.
    ''' </summary>
    Friend Sub SetEditMode()
        Edit()
    End Sub

    ''' <summary>
    ''' Read by ToolStripInit and ButtonKlick; it must be set before Init for the button to appear.
    ''' </summary>
    Friend Property SuchButton() As Boolean
        Get
            Return mSuchButton
        End Get
        Set(ByVal value As Boolean)
            mSuchButton = value
        End Set
    End Property

    ''' <summary>
    ''' The DeleteTest and Trigger lists are read at the moment of a delete or save, so they can be
    ''' changed at any time, also from a VorDeleteTest handler.
    ''' </summary>
    Friend Property DeleteTestTabellen() As String
        Get
            Return mDeletTestString
        End Get
        Set(ByVal strlLDeletTestString As String)
            mDeletTestString = strlLDeletTestString

        End Set
    End Property

    Friend Property TriggerTabellenChange() As String
        Get
            Return TriggerChange
        End Get
        Set(ByVal strlTriggerChange As String)
            TriggerChange = strlTriggerChange
        End Set
    End Property

    Friend Property TriggerTabellenNull() As String
        Get
            Return TriggerNull
        End Get
        Set(ByVal strlTriggerNull As String)
            TriggerNull = strlTriggerNull
        End Set
    End Property

    Friend Property TriggerTabellenDelete() As String
        Get
            Return TriggerDelete
        End Get
        Set(ByVal strlTriggerDelete As String)
            TriggerDelete = strlTriggerDelete

        End Set
    End Property

    ''' <summary>
    ''' Stores the condition with its keyword: 'X = 1' becomes ' AND X = 1 ', and mSelectBrowser
    ''' becomes ' WHERE X = 1 '. Only mask class 1 puts it into Insert1 and Insert2, and only during
    ''' Init, so it must be set before Init.
    ''' </summary>
    Friend WriteOnly Property SelectBedingung() As String
        Set(ByVal Value As String)
            mSelectBedingung = Value
            If Not Fl.IsLeerStr(mSelectBedingung) Then
                mSelectBrowser = cWHE & mSelectBedingung.Trim & " "
                mSelectBedingung = " AND " & mSelectBedingung.Trim & " "
            Else
                mSelectBedingung = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Init builds the CID filters and statements from this value, while other methods read it on
    ''' every call, so it belongs before Init.
    ''' </summary>
    Friend Property Maskenklasse() As Integer
        Get
            Return mMaskenklasse
        End Get
        Set(ByVal Value As Integer)
            mMaskenklasse = Value
        End Set
    End Property

    ''' <summary>
    ''' Read only by ToolStripInit, so it must be set before Init.
    ''' </summary>
    Friend Property SingleMask() As Boolean
        Get
            Return mSingleMask
        End Get
        Set(ByVal Value As Boolean)
            mSingleMask = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, IsDatenGeaendert saves even unchanged data in edit or new mode before moving on.
    ''' </summary>
    Friend Property Zwangsspeichern() As Boolean
        Get
            Return mZwangsspeichern
        End Get
        Set(ByVal Value As Boolean)
            mZwangsspeichern = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets the help file for the host form and turns help on for it; AllControls gives tagged
    ''' controls their tab page's tag as help keyword.
    ''' </summary>
    Friend WriteOnly Property HilfeDatei() As String
        Set(ByVal Datei As String)
            mHelpNamespace = Datei
            mHelpPr.HelpNamespace = mHelpNamespace
            mHelpPr.SetShowHelp(mFenster, True)
        End Set
    End Property

    ''' <summary>
    ''' NotEdit, NotNew and NotDel block their commands at run time while the buttons stay visible;
    ''' with both NotEdit and NotNew set, SpeichernMC saves nothing.
    ''' </summary>
    Friend Property NotEdit() As Boolean
        Get
            Return mNotEdit
        End Get
        Set(ByVal value As Boolean)
            mNotEdit = value
        End Set
    End Property

    Friend Property NotNew() As Boolean
        Get
            Return mNotNew
        End Get
        Set(ByVal value As Boolean)
            mNotNew = value
        End Set
    End Property

    Friend Property NotDel() As Boolean
        Get
            Return mNotDel
        End Get
        Set(ByVal value As Boolean)
            mNotDel = value
        End Set
    End Property

    ''' <summary>
    ''' True only while FillDisplay writes to the controls, so change handlers of the owning form
    ''' can tell loaded values from user input.
    ''' </summary>
    Friend ReadOnly Property DisplayInAktion() As Boolean
        Get
            Return mDisplayInAktion
        End Get
    End Property

    ''' <summary>
    ''' Set by mFenster_Closing before Beenden runs; SpeichernMC reads and clears it to skip
    ''' reloading the record while the form closes.
    ''' </summary>
    Private BeendenInarbeit As Boolean = False

    ''' <summary>
    ''' Every close, by button or window frame, passes through Beenden. Static Inarb lets the nested
    ''' Closing raised by Beenden's own Close run through without a cancel. A False result from
    ''' Beenden, such as when IsDatenGeaendert refuses, cancels the close.
    ''' </summary>
    Private Sub mFenster_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mFenster.Closing
        Static Inarb As Boolean
        If Inarb Then Exit Sub
        Inarb = True
        BeendenInarbeit = True
        If Not Beenden() Then e.Cancel = True
        Inarb = False
    End Sub


#End Region

End Class
