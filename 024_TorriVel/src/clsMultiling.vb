' Translates Windows Forms captions, menus, toolbar and tool-strip items and list-view headers
' into the current language using two tables: Multiling holds each source text in T0 and
' translations in columns named "T" plus a language number, and MultilingElemente maps a form name
' plus a derived control key to a Text_ID. TrasWindow and TransMenue set mFormName, then walk the
' controls recursively and call Elemente for each item. Elemente caches one form's mappings in
' dtForm. For a key it has not seen, Elemente calls TranslateText, which finds or creates the
' Multiling row and leaves its ID in LastTextID for the mapping insert that follows. Texts are
' found by string hash and then confirmed by exact comparison, and language 0 means no
' translation.
Imports System.Data.OleDb
Imports Cder293_05.ClassMyLib

Friend Class clsMultiling
    ''' <summary>
    ''' Language number that builds the column name "T" &amp; TranslateIn; it is refreshed from
    ''' getSprache before each translating pass.
    ''' </summary>
    Dim TranslateIn As Integer
    Dim mFormName As String
    ''' <summary>
    ''' Form whose mappings are currently in dtForm; Elemente reloads them when this differs from
    ''' mFormName.
    ''' </summary>
    Dim LodedFormName As String
    ''' <summary>
    ''' Text_ID found or created by the latest TranslateText call; Elemente writes it into the new
    ''' mapping, so TranslateText must run first.
    ''' </summary>
    Dim LastTextID As Integer
    ''' <summary>
    ''' Cached mappings for one form: column 0 is the translation, null if no text row matches, and
    ''' column 1 is ControlName.
    ''' </summary>
    Dim dtForm As DataTable
    Private mCon As clsConnectionOleDB

    Friend Sub New()

        mCon = pp.ConSys
        TranslateIn = pp.SystemSpracheNummer

        ' The condition reduces to getSprache() <> 0; otherwise TranslateIn keeps the system
        ' language number.
        If (getSprache() <> 0 Or pp.SystemSpracheNummer <> 0) AndAlso getSprache() <> 0 Then
            TranslateIn = getSprache()
        End If
    End Sub

    Friend Sub TransMenue(ByVal menu As MainMenu, ByVal Formname As String)
        ' Equivalent to getSprache() <> 0, so language 0 leaves the menu untouched.
        If getSprache() <> 0 Or (pp.SystemSpracheNummer <> 0 And getSprache() <> 0) Then
            TranslateIn = getSprache()
            mFormName = Formname
            Call AllMenuControls(menu.MenuItems)
            If dtForm IsNot Nothing Then
                dtForm.Dispose()
            End If
        End If
    End Sub
    Friend Sub TrasWindow(ByVal Fenster As Form)
        If getSprache() <> 0 Or (pp.SystemSpracheNummer <> 0 And getSprache() <> 0) Then
            TranslateIn = getSprache()
            mFormName = Fenster.Name
            ' A Tag containing "NOMULT" keeps the caption as it is, but child controls are still
            ' processed.
            If InStr(Fenster.Tag, "NOMULT") < 1 Then
                Fenster.Text = TransText(Fenster.Text)
            End If
            Call AllControls(Fenster.Controls)
            If dtForm IsNot Nothing Then
                dtForm.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Translates a text that is not bound to a control key; with language 0 it is returned
    ''' unchanged, and unknown texts are added to Multiling as a side effect.
    ''' </summary>
    Friend Function TransText(ByVal GermanText As String) As String  ' Multilingual

        Dim cText As String
        Dim cTrans As String

        cText = GermanText
        cTrans = ""
        If getSprache() <> 0 Or (pp.SystemSpracheNummer <> 0 And getSprache() <> 0) Then
            TranslateIn = getSprache()
            cTrans = TranslateText(cText)
        Else
            cTrans = cText
        End If

        Return cTrans
    End Function
    ''' <summary>
    ''' Returns the Text_ID whose T0 equals FindText exactly, or 0 if none does; the hash only
    ''' narrows the rows, because different strings can share a hash.
    ''' </summary>
    Friend Function GetTextID(ByVal FindText As String) As Integer

        Dim FoundTextID As Integer
        Dim HashCode As Integer
        Dim strSQL As String
        Dim DMr As OleDbDataReader
        Dim CText As String

        FoundTextID = 0
        HashCode = FindText.GetHashCode
        strSQL = "SELECT T0, Text_ID FROM Multiling WHERE HashCode =" & HashCode.ToString & ";"
        DMr = mCon.ReaderRead(strSQL)
        FoundTextID = 0
        Do While DMr.Read
            CText = mCon.GetString(0, DMr)
            If CText = FindText Then
                FoundTextID = mCon.GetInt(1, DMr)
                Exit Do
            End If
        Loop
        Call mCon.ReaderClos(DMr)

        Return FoundTextID

    End Function
    ''' <summary>
    ''' Returns the column for Sprache, falling back to T0 when it is null or empty; gives "" for
    ''' Index &lt;= 0 or an unknown ID, and with the default Sprache 0 it reads T0 twice.
    ''' </summary>
    Friend Function GetText(ByVal Index As Integer, Optional ByVal Sprache As Integer = 0) As String

        Dim strSQL As String
        Dim DMr As OleDbDataReader
        Dim T0Text As String


        GetText = ""
        If Index > 0 Then
            strSQL = "SELECT T0, T" & Sprache.ToString & " FROM Multiling WHERE Text_ID =" & Index.ToString & ";"
            DMr = mCon.ReaderRead(strSQL)
            Do While DMr.Read
                Call DMr.GetString(0)
                T0Text = DMr.GetString(0)
                If DMr.IsDBNull(1) Then GetText = "" Else GetText = DMr.GetString(1)
                If GetText = "" Then GetText = T0Text
            Loop
            Call mCon.ReaderClos(DMr)
        End If

    End Function

    ''' <summary>
    ''' Replaces the source text of an existing row and recomputes the hash, since every lookup
    ''' searches by HashCode first; empty text or an ID &lt;= 0 does nothing.
    ''' </summary>
    Friend Sub ChangeText(ByVal cText As String, ByVal Text_ID As Integer)

        Dim strSQL As String
        Dim HashCode As Integer

        If cText.Length > 0 And Text_ID > 0 Then
            HashCode = cText.GetHashCode
            strSQL = "UPDATE Multiling SET T0={$}, HashCode={#} WHERE Text_ID = {#};"
            strSQL = mCon.ImplantSQL(strSQL, cText, HashCode, Text_ID)
            Call mCon.ExecuteNQ(strSQL)
        End If

    End Sub
    ''' <summary>
    ''' Recurses into every submenu, separators included. The key is the untranslated text plus "/M"
    ''' plus the position; for example, "Datei" at index 0 gives "Datei/M0".
    ''' </summary>
    Private Sub AllMenuControls(ByRef Ctrls As Menu.MenuItemCollection)
        Dim MI As MenuItem

        For Each MI In Ctrls

            If MI.Text.Length > 0 And MI.Text <> "-" Then
                MI.Text = Elemente(MI.Text & "/M" & MI.Index.ToString, MI.Text)
            End If
            Call AllMenuControls(MI.MenuItems)

        Next
    End Sub
    Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)

        Dim cControl As Control
        Dim ToolStrip As ToolStrip
        Dim Itm As ToolStripItem
        Dim ix As Integer
        Dim ToolBar As ToolBar
        Dim Button As ToolBarButton
        Dim cText As String
        Dim cName As String
        Dim MI As MenuItem
        Dim LView As ListView
        Dim Header As ColumnHeader

        For Each cControl In Ctrls

            ' Input controls hold user data, so their text is left alone, but their children are
            ' still visited at the end of the loop.
            Dim Treatcontrol As Boolean
            Treatcontrol = True
            If TypeOf cControl Is TextBox Then
                Treatcontrol = False
            ElseIf TypeOf cControl Is ComboBox Then
                Treatcontrol = False
            ElseIf TypeOf cControl Is NumericUpDown Then
                Treatcontrol = False
            ElseIf TypeOf cControl Is UniNum.UniNum Then
                Treatcontrol = False
            End If
            If Treatcontrol Then
                If InStr(cControl.Tag, "NOMULT") < 1 Then
                    If cControl.Text.Length > 0 Then
                        cControl.Text = Elemente(cControl.Name, cControl.Text)
                    End If
                    If TypeOf cControl Is ToolStrip Then
                        ToolStrip = cControl
                        For ix = 0 To ToolStrip.Items.Count - 1
                            Itm = ToolStrip.Items(ix)
                            If Not TypeOf Itm Is ToolStripTextBox Then
                                cName = ""
                                cText = ""
                                If cControl.Name = "" Then   'Toolstripnamen fehlen entweder R L T
                                    ' Unnamed strips are keyed by each item's ImageIndex, so two
                                    ' unnamed items with the same image share one key.
                                    cName = "NoName" & Itm.ImageIndex.ToString
                                Else
                                    cName = cControl.Name
                                End If
                                If Itm.Text.Length > 0 Then
                                    cText = Itm.Text
                                    ' The key uses the untranslated text: strip "tsMain" with item
                                    ' "Speichern" gives "tsMain/BSpeichern" and tooltip key
                                    ' "tsMain/TSpeichern"; an item without text yields "tsMain/T".
                                    Itm.Text = Elemente(cName & "/B" & cText, Itm.Text)
                                End If
                                If Itm.ToolTipText IsNot Nothing Then
                                    If Itm.ToolTipText.Length > 0 Then
                                        Itm.ToolTipText = Elemente(cName & "/T" & cText, Itm.ToolTipText)
                                    End If
                                End If
                            End If
                        Next
                    End If

                    If TypeOf cControl Is ToolBar Then
                        ToolBar = cControl
                        For Each Button In ToolBar.Buttons
                            cName = ""
                            cText = ""
                            If cControl.Name = "" Then
                                cName = "NoName" & Button.ImageIndex.ToString
                            Else
                                cName = cControl.Name
                            End If
                            If Button.Text.Length > 0 Then
                                cText = Button.Text
                                Button.Text = Elemente(cName & "/B" & cText, Button.Text)
                            End If
                            If Button.ToolTipText.Length > 0 Then
                                Button.ToolTipText = Elemente(cName & "/T" & cText, Button.ToolTipText)
                            End If

                            If Button.DropDownMenu IsNot Nothing Then
                                For Each MI In Button.DropDownMenu.MenuItems
                                    If MI.Text.Length > 0 And MI.Text <> "-" Then
                                        Dim Tagname As String       'Datenbankname für Unterscheidung im Form
                                        Tagname = ""
                                        If Button.Tag Is Nothing Then
                                            Tagname = ""
                                        Else
                                            Tagname = Button.Tag.ToString
                                        End If
                                        ' Dropdown keys combine the toolbar name, "/Bc", the item
                                        ' position and the button's Tag, so the Tag separates
                                        ' items of different buttons that would otherwise share a
                                        ' key.
                                        MI.Text = Elemente(cControl.Name & "/Bc" & MI.Index.ToString & Tagname, MI.Text)
                                    End If
                                Next
                            End If
                        Next

                    End If
                    If TypeOf cControl Is ListView Then
                        LView = cControl
                        For Each Header In LView.Columns
                            If Header.Text.Length > 0 Then
                                ' The header key is the list name plus "Ch" plus the column index,
                                ' with no slash; column 2 of "lvList" gives "lvListCh2".
                                Header.Text = Elemente(cControl.Name & "Ch" & Header.Index.ToString, Header.Text)
                            End If
                        Next
                    End If
                End If
            End If

            ' This runs for every control, including skipped and NOMULT ones, so nested containers
            ' are always walked.
            Call AllControls(cControl.Controls)
        Next

    End Sub

    ''' <summary>
    ''' Uses the user language when it is set, otherwise the system language number.
    ''' </summary>
    Private Function getSprache() As Integer
        If Not IsNothing(pp.Usersprache) Then
            getSprache = pp.Usersprache
        Else
            getSprache = pp.SystemSpracheNummer
        End If
    End Function
    Private Function Elemente(ByVal ControlName As String, ByVal cText As String) As String
        Dim strSQL As String
        Dim st As DataRow()

        Elemente = ""
        ' Loads every mapping for mFormName once per form; the RIGHT JOIN keeps mappings whose
        ' text row is missing, giving them a null translation.
        If LodedFormName <> mFormName Then
            If dtForm IsNot Nothing Then
                dtForm.Clear()
            End If
            strSQL = "SELECT M.T" & TranslateIn & " , Me.ControlName FROM Multiling AS M RIGHT JOIN MultilingElemente AS Me ON M.Text_ID = Me.TextID WHERE Me.FormName ={$};"
            strSQL = mCon.ImplantSQL(strSQL, mFormName)
            dtForm = mCon.TableRead("Form", strSQL, True)
            LodedFormName = mFormName
        End If

        ' Single quotes are doubled because the key is embedded in a DataTable filter expression.
        st = dtForm.Select("ControlName = '" & Replace(ControlName, "'", "''") & "'")

        If st.GetUpperBound(0) > -1 Then
            If Not IsDBNull(st(0)(0)) Then
                Elemente = st(0)(0)             'Falls Übersetzung vorhanden gleich zurückgeben
            Else
                Elemente = ""
            End If
            ' A missing or empty translation falls back to the text currently shown.
            If Elemente.Length = 0 Then
                Elemente = cText
            End If
        Else
            ' TranslateText sets LastTextID, which the insert below needs. The row added to dtForm
            ' lets a repeated key in the same pass hit the cache instead of inserting again.
            Elemente = TranslateText(cText) 'Falls Übersetzung nicht gefunden wurde in Multiline anlegen.
            strSQL = "INSERT INTO MultilingElemente(FormName, ControlName, TextID) VALUES({$},{$},{#});"
            strSQL = mCon.ImplantSQL(strSQL, mFormName, ControlName, LastTextID)
            Call mCon.ExecuteNQ(strSQL)
            dtForm.Rows.Add(Elemente, ControlName)
        End If

    End Function

    Private Function TranslateText(ByVal GText As String) As String

        TranslateText = ""
        If GText.Length > 0 Then
            Dim Found As Integer
            Dim HashCode As Integer
            Dim strSQL As String
            Dim DMr As OleDbDataReader
            Dim cText As String
            Dim strCommand As String

            Found = 0
            HashCode = GText.GetHashCode
            strSQL = "SELECT Text_ID, T0, T" & TranslateIn & " FROM Multiling WHERE HashCode =" & HashCode.ToString & ";"
            DMr = mCon.ReaderRead(strSQL)
            Found = 0
            Do While DMr.Read
                ' LastTextID takes each row's ID as it is read, so after an exact match it holds
                ' the matching ID.
                LastTextID = mCon.GetInt(0, DMr)
                cText = mCon.GetString(1, DMr)
                If cText = GText Then
                    TranslateText = mCon.GetString(2, DMr)
                    Found = 1
                    If TranslateText.Length = 0 Then
                        TranslateText = GText
                    End If
                    Exit Do
                End If
            Loop
            Call mCon.ReaderClos(DMr)
            If Found = 0 Then
                ' The new ID is the current maximum plus one. The row holds only T0 and the hash,
                ' so the source text is returned until a translation is stored.
                LastTextID = mCon.ExecuteSCInt("SELECT MAX(Text_ID) FROM Multiling;") + 1
                TranslateText = GText
                strCommand = mCon.ImplantSQL("INSERT INTO Multiling(Text_ID, HashCode, T0) VALUES({#},{#},{$});", LastTextID, HashCode, GText)
                Call mCon.ExecuteNQ(strCommand)
            End If
        End If


    End Function


End Class
