''' <summary>
''' Translates the captions of Windows Forms windows, menus, tool bars and list view columns into
''' the current language using two database tables. Multiling holds each source text in T0 and its
''' translations in columns T1, T2 and so on, and MultilingElemente maps a form name plus element
''' key to a Text_ID. TransWindow and TransMenue walk the control or menu tree, build a key for each
''' element and pass it to Elemente, which reads the form's mappings once into dtForm and falls back
''' to TranslateText for unknown keys. TranslateText finds or creates the Multiling row by hash code
''' and exact source text and leaves its id in LastTextID, which Elemente then stores for the new
''' key, so the two calls must run in that order. ViewFormControl lets the user pick an element on
''' screen and edit its translation in place.
''' </summary>
Friend Class clsMultiling
    ''' <summary>
    ''' Language number whose column T&lt;n&gt; is read and written; each public entry point
    ''' refreshes it from getSprache before use.
    ''' </summary>
    Dim TranslateIn As Integer
    Dim mFormName As String
    ''' <summary>
    ''' Form whose mappings dtForm currently holds; Elemente reloads dtForm only when mFormName
    ''' differs from it.
    ''' </summary>
    Dim LodedFormName As String
    ''' <summary>
    ''' Text_ID of the Multiling row that TranslateText last matched or created; Elemente reads it
    ''' right afterwards to link a newly seen key.
    ''' </summary>
    Dim LastTextID As Integer
    ''' <summary>
    ''' Cache of the current form's mappings: column 0 is the translation in language TranslateIn,
    ''' column 1 the element key.
    ''' </summary>
    Dim dtForm As DataTable
    ''' <summary>
    ''' Keeps ViewFormControl from starting again while its editor dialog is open; every exit path
    ''' of that method resets it.
    ''' </summary>
    Dim isViewWorking As Boolean

    Friend Sub New()
        ' Starts from the system language and switches to the user's language whenever getSprache
        ' gives a nonzero number.
        TranslateIn = Cnf.SystemSpracheNummer
        If Not IsNothing(Cnf) Then
            If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 Then
                If getSprache() <> 0 Then TranslateIn = getSprache()
            End If
        End If

    End Sub
    Friend Sub TransMenue(ByVal menu As MainMenu, ByVal Formname As String)
        ' Because And binds tighter than Or, the test comes down to getSprache() <> 0, so language
        ' 0 leaves the menu texts unchanged.
        If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            mFormName = Formname

            AllMenuControls(menu.MenuItems)
            If Not dtForm Is Nothing Then dtForm.Dispose()
        End If

    End Sub

    Friend Sub TransWindow(ByVal Fenster As Form)
        If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            mFormName = Fenster.Name
            ' A Tag containing NOMULT keeps the caption, and a missing Tag counts as no marker.
            ' The caption goes through TransText, so it is matched by its text rather than by an
            ' element key.
            If InStr(Fenster.Tag, "NOMULT") < 1 Then
                Fenster.Text = TransText(Fenster.Text)
            End If
            AllControls(Fenster.Controls)
            If Not dtForm Is Nothing Then dtForm.Dispose()
        End If
    End Sub

    Private Sub AllMenuControls(ByRef Ctrls As System.Windows.Forms.Menu.MenuItemCollection)
        For Each cntrl As MenuItem In Ctrls
            If cntrl.Text.Length > 0 And cntrl.Text <> "-" Then
                ' The key is the source text plus /M plus the item's position among its siblings,
                ' e.g. Open at index 0 gives Open/M0. Separators and empty items are skipped, but
                ' their submenus are still walked.
                cntrl.Text = Elemente(cntrl.Text + "/M" + cntrl.Index.ToString, cntrl.Text)
            End If
            AllMenuControls(cntrl.MenuItems)

        Next
    End Sub

    Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)
        Dim tb As System.Windows.Forms.ToolBar
        Dim lvl As System.Windows.Forms.ListView
        For Each cntrl As Control In Ctrls
            ' Input controls keep their Text because it holds user data. NOMULT in a Tag skips
            ' only that control, since the recursion at the end of the loop still visits the
            ' children of both kinds.
            If TypeOf (cntrl) IsNot TextBox And TypeOf (cntrl) IsNot ComboBox And TypeOf (cntrl) IsNot DateTimePicker _
                And TypeOf (cntrl) IsNot UniNum.UniNum And TypeOf (cntrl) IsNot UniNum.UniDate Then

                If Not InStr(cntrl.Tag, "NOMULT") > 0 Then

                    If cntrl.Text.Length > 0 Then
                        ' Plain controls are keyed by their Name alone.
                        cntrl.Text = Elemente(cntrl.Name, cntrl.Text)
                    End If
                    If TypeOf (cntrl) Is ToolStrip Then
                        With DirectCast(cntrl, ToolStrip)
                            For idx As Integer = 0 To .Items.Count - 1
                                Dim TSI As ToolStripItem = .Items.Item(idx)
                                If Not TypeOf (TSI) Is ToolStripTextBox And Not TypeOf (TSI) Is ToolStripStatusLabel Then
                                    Dim name As String = ""
                                    Dim AText As String = ""
                                    ' Items are keyed by the strip's name plus the item's current
                                    ' text, so two items with equal text on one strip share a key.
                                    ' An unnamed strip uses NoName plus the item's image index,
                                    ' e.g. ImageIndex 3 and text Save give NoName3/BSave.
                                    If cntrl.Name = "" Then name = "NoName" & TSI.ImageIndex.ToString Else name = cntrl.Name
                                    If TSI.Text.Length > 0 Then
                                        AText = TSI.Text
                                        TSI.Text = Elemente(name + "/B" + AText, TSI.Text)
                                    End If
                                    ' The tooltip key reuses the item text, so an item without
                                    ' text gets the key name/T.
                                    If Not TSI.ToolTipText Is Nothing Then
                                        If TSI.ToolTipText.Length > 0 Then TSI.ToolTipText = Elemente(name + "/T" + AText, TSI.ToolTipText)
                                    End If
                                End If
                            Next
                        End With
                    End If

                    If TypeOf (cntrl) Is ToolBar Then
                        tb = DirectCast(cntrl, ToolBar)
                        For Each TBI As ToolBarButton In tb.Buttons
                            Dim name As String = ""
                            Dim AText As String = ""
                            ' Buttons follow the same /B and /T key scheme as tool strip items.
                            If cntrl.Name = "" Then name = "NoName" & TBI.ImageIndex.ToString Else name = cntrl.Name
                            If TBI.Text.Length > 0 Then
                                AText = TBI.Text
                                TBI.Text = Elemente(name + "/B" + AText, TBI.Text)
                            End If
                            If TBI.ToolTipText.Length > 0 Then
                                TBI.ToolTipText = Elemente(name + "/T" + AText, TBI.ToolTipText)
                            End If
                            If Not TBI.DropDownMenu Is Nothing Then
                                For Each menuitem As MenuItem In TBI.DropDownMenu.MenuItems
                                    If menuitem.Text.Length > 0 And menuitem.Text <> "-" Then
                                        Dim strTag As String = ""
                                        If TBI.Tag Is Nothing Then
                                            strTag = ""
                                        Else
                                            strTag = TBI.Tag.ToString()
                                        End If
                                        ' Drop-down entries are keyed by toolbar name, /Bc, the
                                        ' entry's index and the button's Tag text, e.g. index 2
                                        ' with Tag X on tbMain gives tbMain/Bc2X. A button without
                                        ' a Tag adds nothing.
                                        menuitem.Text = Elemente(cntrl.Name + "/Bc" + menuitem.Index.ToString + strTag, menuitem.Text)
                                    End If
                                Next
                            End If
                        Next
                    End If

                    If TypeOf (cntrl) Is ListView Then
                        lvl = DirectCast(cntrl, ListView)
                        For Each chd As ColumnHeader In lvl.Columns
                            If chd.Text.Length > 0 Then
                                ' Keyed by list view name, Ch and column index, e.g. column 2 of
                                ' lvItems gives lvItemsCh2; ViewFormControl builds the same key to
                                ' find the row again.
                                chd.Text = Elemente(cntrl.Name & "Ch" & chd.Index.ToString, chd.Text)
                            End If
                        Next
                    End If

                End If
            End If
            AllControls(cntrl.Controls)
        Next
    End Sub

    Private Function getSprache() As Integer
        ' Uses the user's language when one is set, otherwise the system language number.
        If Not IsNothing(Cnf.UserSprache) Then
            getSprache = Cnf.UserSprache
        Else
            getSprache = Cnf.SystemSpracheNummer
        End If
    End Function
    Private Function Elemente(ByVal ControlName As String, ByVal cText As String) As String
        Dim sTmp As String = ""
        Elemente = ""
        ' Mappings are read once per form, and switching mFormName clears and reloads dtForm. The
        ' RIGHT JOIN keeps keys whose text row is missing, giving them a DBNull translation.
        If LodedFormName <> mFormName Then
            If Not dtForm Is Nothing Then dtForm.Clear()
            sTmp = "SELECT M.T" & TranslateIn & " , Me.ControlName FROM Multiling AS M RIGHT JOIN MultilingElemente AS Me ON M.Text_ID = Me.TextID WHERE Me.FormName ={$};"
            sTmp = Fl.ImplantSQL(sTmp, mFormName)
            dtForm = ConSys.TableRead("Form", sTmp, True)
            LodedFormName = mFormName
        End If

        ' Single quotes are doubled so that a key holding a caption with an apostrophe stays a
        ' valid DataTable.Select literal.
        Dim sFilter As String = "ControlName = '" & Replace(ControlName, "'", "''") & "'"
        Try
            Dim drTmp As DataRow() = dtForm.Select(sFilter)
            If drTmp.GetUpperBound(0) > -1 Then
                Dim dr As DataRow = drTmp(0)
                ' A known key with a null or empty translation keeps its original text.
                If Not IsDBNull(dr(0)) Then
                    Elemente = dr(0)
                Else
                    Elemente = ""
                End If
                If Elemente.Length = 0 Then Elemente = cText
            Else
                ' For an unknown key, TranslateText finds or creates the text row and sets
                ' LastTextID, and this must happen before the insert links the key to it. The row
                ' added to dtForm keeps the same key from being inserted twice while this form
                ' stays loaded.
                Elemente = TranslateText(cText)
                sTmp = "INSERT INTO MultilingElemente(FormName, ControlName, TextID) VALUES({$},{$},{#});"
                sTmp = Fl.ImplantSQL(sTmp, mFormName, ControlName, LastTextID)
                ConSys.ExecuteNQ(sTmp)
                dtForm.Rows.Add(Elemente, ControlName)
            End If
        Catch ex As Exception
            ' Any failure, such as a database error, leaves the text as it was, marks the error as
            ' handled and logs the filter and the last SQL.
            Elemente = cText
            gbl_ErrorBehandelt = True
            Fl.SchreibProblemLog(sFilter & " ; " & sTmp & " ; " & ex.Message)
        End Try
    End Function
    Friend Function TransText(ByVal GermanText As String) As String
        Dim GText As String = GermanText
        ' Same test as in TransMenue: for language 0 the input is returned unchanged.
        If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            TransText = TranslateText(GText)
        Else
            TransText = GText
        End If
    End Function

    Private Function TranslateText(ByVal GText As String) As String
        Dim toReturn As String = ""
        If GText.Length > 0 Then
            Dim IdFound As Integer = 0
            ' Rows are found by the string's GetHashCode, so a lookup hits only if it yields the
            ' same value as when the row was stored. Several texts can share a hash, which is why
            ' the loop compares T0 exactly.
            Dim iHashCode As Integer = GText.GetHashCode
            Dim sTmp As String = "SELECT Text_ID, T0, T" & TranslateIn & " FROM Multiling WHERE HashCode =" & iHashCode.ToString & ";"

            Dim LDR As OleDb.OleDbDataReader = ConSys.ReaderRead(sTmp)
            IdFound = 0
            While LDR.Read
                LastTextID = Fl.GetInt(0, LDR)
                If Fl.GetString(1, LDR) = GText Then
                    'gefunden
                    toReturn = Fl.GetString(2, LDR)
                    IdFound = 1
                    ' Length is converted to Boolean, so any non-empty translation ends the
                    ' search, and an empty one returns the source text.
                    If toReturn.Length Then Exit While
                    toReturn = GText
                    Exit While
                End If
            End While
            ConSys.ReaderClos(LDR)

            ' For languages above 1, a stored text whose translation is empty or equal to the
            ' source falls back to column T1 when that column is filled.
            If TranslateIn > 1 And toReturn = GText And IdFound = 1 Then
                Dim EnglischText As String = ""
                sTmp = "SELECT T1 FROM Multiling WHERE Text_ID =" & LastTextID.ToString & ";"
                LDR = ConSys.ReaderRead(sTmp)
                If LDR.Read Then
                    'gefunden
                    EnglischText = Fl.GetString(0, LDR)
                End If
                ConSys.ReaderClos(LDR)
                If EnglischText <> "" Then
                    toReturn = EnglischText
                End If

            End If


            ' For a new source text the id is one above the current maximum, e.g. MAX 41 gives 42.
            ' Only T0 is filled, so later lookups return the source text until a translation is
            ' entered.
            If IdFound = 0 Then
                sTmp = "SELECT MAX(Text_ID) FROM Multiling;"
                LastTextID = ConSys.ExecuteSCInt(sTmp) + 1
                toReturn = GText
                sTmp = "INSERT INTO Multiling(Text_ID, HashCode, T0) VALUES({#},{#},{$});"
                sTmp = Fl.ImplantSQL(sTmp, LastTextID, iHashCode, GText)
                ConSys.ExecuteNQ(sTmp)
            End If
        End If

        Return toReturn
    End Function

    ''' <summary>
    ''' Returns the Text_ID whose T0 equals FindText exactly, using the same hash lookup as
    ''' TranslateText. It gives 0 when the text is Nothing or not stored, and unlike TranslateText
    ''' it never inserts.
    ''' </summary>
    Friend Function GetTextID(ByVal FindText As String) As Integer
        Dim toReturn As Integer = 0
        If FindText Is Nothing Then Exit Function
        Dim iHashCode As Integer = FindText.GetHashCode
        Dim sTmp As String = "SELECT T0, Text_ID FROM Multiling WHERE HashCode =" & iHashCode.ToString & ";"
        Dim LDR As OleDb.OleDbDataReader = ConSys.ReaderRead(sTmp)
        toReturn = 0
        While LDR.Read
            If Fl.GetString(0, LDR) = FindText Then
                toReturn = Fl.GetInt(1, LDR)
                Exit While
            End If
        End While
        ConSys.ReaderClos(LDR)
        Return toReturn
    End Function
    ''' <summary>
    ''' Reads the row by id. Sprache 0 selects T0 twice, an empty translation falls back to T0, and
    ''' ids of 0 or below give an empty string.
    ''' </summary>
    Friend Function GetText(ByVal Index As Integer, Optional ByVal Sprache As Integer = 0) As String
        Dim toReturn As String = ""
        If Index > 0 Then
            Dim sTmp As String = "SELECT T0, T" & Sprache.ToString & " FROM Multiling WHERE Text_ID =" & Index.ToString & ";"
            Dim LDR As OleDb.OleDbDataReader = ConSys.ReaderRead(sTmp)

            While LDR.Read
                Dim sDefault As String = LDR.GetString(0)
                Dim sAnswer As String = LDR.GetString(0)
                toReturn = Fl.GetString(1, LDR)
                If toReturn = "" Then toReturn = sDefault
            End While
            ConSys.ReaderClos(LDR)
        End If
        Return toReturn
    End Function

    Friend Sub ViewFormControl(ByVal ctl As Form, ByVal X As Integer, ByVal y As Integer)
        If isViewWorking = True Then Exit Sub
        isViewWorking = True
        ' X and y are compared with RectangleToScreen results, so they are screen coordinates; the
        ' 1x1 rectangle acts as the hit point for IntersectsWith.
        Dim SearchRec As Rectangle = New Rectangle(X, y, 1, 1)
        Dim ctrlr As System.Drawing.Rectangle
        Dim FormName As String = ctl.Name
        Dim cName As String = ""
        Dim ContainerControl As Control = Nothing
        Dim lvColumn As ColumnHeader = Nothing
        ' Takes the innermost visible control under the point. Input controls and NOMULT controls
        ' end the call without an editor, just as they are skipped during translation.
        Dim foundControl As Control = FindControll(ctl, SearchRec)
        If Not foundControl Is Nothing Then
            If TypeOf foundControl Is System.Windows.Forms.TextBox Or
                TypeOf foundControl Is System.Windows.Forms.ComboBox Or
                TypeOf foundControl Is System.Windows.Forms.DateTimePicker Or
                TypeOf foundControl Is UniNum.UniNum Or
                TypeOf foundControl Is UniNum.UniDate Then
                isViewWorking = False
                Exit Sub
            End If
            If Not foundControl.Tag Is Nothing Then
                If InStr(foundControl.Tag.ToString, "NOMULT") > 0 Then
                    isViewWorking = False
                    Exit Sub
                End If
            End If
            ' A tab control is edited under its own name, and only while a tab is selected.
            If TypeOf foundControl Is TabControl Then
                If DirectCast(foundControl, TabControl).SelectedTab IsNot Nothing Then
                    cName = foundControl.Name
                    ContainerControl = foundControl
                End If
            ElseIf TypeOf foundControl Is ToolBar Then
                Dim tb As ToolBar = foundControl
                For Each TBI As ToolBarButton In tb.Buttons
                    ctrlr = tb.RectangleToScreen(TBI.Rectangle)
                    If ctrlr.IntersectsWith(SearchRec) Then
                        ' The key holds the caption AllControls found, the source text. A translated
                        ' button shows the text of its element in this language.
                        cName = ConSys.ExecuteSCString("SELECT MultilingElemente.ControlName FROM MultilingElemente INNER JOIN Multiling ON MultilingElemente.TextID = Multiling.Text_ID WHERE MultilingElemente.FormName=? AND MultilingElemente.ControlName LIKE ? AND Multiling.T" & TranslateIn.ToString & "=?;", FormName, tb.Name & "/B%", TBI.Text)
                        If cName = "" Then cName = tb.Name & "/B" & TBI.Text
                        ContainerControl = foundControl
                        Exit For
                    End If
                Next
            ElseIf TypeOf foundControl Is ListView Then
                Dim LV As ListView = foundControl
                ' The client area is widened column by column until it reaches the point. E.g.
                ' with the area at screen x 500 and widths 100 and 80, x 650 misses 500..601 but
                ' lies in 500..681, so column 1 is picked. The full height counts, so a click on
                ' any row picks its column.
                ctrlr = LV.RectangleToScreen(LV.ClientRectangle)
                ctrlr.Width = 1
                For Each CHD As ColumnHeader In LV.Columns
                    ctrlr.Width += CHD.Width
                    If ctrlr.IntersectsWith(SearchRec) Then
                        cName = foundControl.Name & "Ch" & CHD.Index.ToString
                        lvColumn = CHD
                        ContainerControl = foundControl
                        Exit For
                    End If
                Next
            Else
                cName = foundControl.Name
                ContainerControl = foundControl
            End If
        Else
            ' When no child lies under the point, the form itself is edited if the point is in its
            ' client area, keyed by the form name.
            If Not ctl.Tag Is Nothing Then
                If InStr(ctl.Tag.ToString, "NOMULT") > 0 Then
                    isViewWorking = False
                    Exit Sub
                End If
            End If
            ctrlr = ctl.RectangleToScreen(ctl.ClientRectangle)
            If ctrlr.IntersectsWith(SearchRec) Then
                cName = ctl.Name
                ContainerControl = ctl
            End If
        End If
        If FormName <> "" And cName <> "" Then
            Dim sTmp As String
            Dim LDR As OleDb.OleDbDataReader
            Dim txtID As Integer = 0
            Dim t0 As String = ""
            Dim t1 As String = ""
            Dim t2 As String = ""
            ' Looks up the element's text row by the same form name and key that AllControls
            ' stored.
            sTmp = "SELECT Multiling.Text_ID, Multiling.T0, Multiling.T1, Multiling.T" & TranslateIn.ToString & " FROM MultilingElemente INNER JOIN Multiling ON MultilingElemente.TextID = Multiling.Text_ID WHERE MultilingElemente.FormName={$} AND MultilingElemente.ControlName={$};"
            sTmp = Fl.ImplantSQL(sTmp, FormName, cName)
            LDR = ConSys.ReaderRead(sTmp)
            If LDR.Read Then
                txtID = Fl.GetInt(0, LDR)
                t0 = Fl.GetString(1, LDR)
                t1 = Fl.GetString(2, LDR)
                t2 = Fl.GetString(3, LDR)
            End If
            ConSys.ReaderClos(LDR)

            If txtID > 0 Then

                Dim FrmMultLing As CFrmMulilingForm = New CFrmMulilingForm
                Dim sSprache As String = Cnf.Sprachen.GetNameDisplay(TranslateIn)
                ' The editor gets the source text T0, T1 and the current translation; nothing
                ' changes unless the dialog reports True.
                If FrmMultLing.StarteForm(t0, t1, t2, txtID, sSprache) Then
                    ' Language 0 is never written, because T0 is the source text that the hash
                    ' lookup compares against.
                    If t2 <> FrmMultLing.txtMultiling.Text And Not TranslateIn = 0 Then
                        t2 = FrmMultLing.txtMultiling.Text
                        sTmp = "UPDATE Multiling SET T" & TranslateIn.ToString & "={$} WHERE Text_ID = {#};"
                        sTmp = Fl.ImplantSQL(sTmp, t2, txtID)
                        ConSys.ExecuteNQ(sTmp)
                    End If
                    FrmMultLing.Close()
                    FrmMultLing = Nothing
                    ' The new text goes onto the picked list view column, otherwise onto
                    ' ContainerControl's Text; an empty translation shows the source text instead.
                    If t2 = "" Then t2 = t0
                    If lvColumn IsNot Nothing Then lvColumn.Text = t2 Else ContainerControl.Text = t2
                End If
            End If
        End If


        isViewWorking = False
    End Sub

    ''' <summary>
    ''' Scans children in collection order and returns the first visible one whose screen rectangle
    ''' touches rc, descending into it for a deeper visible match. An invisible hit with no visible
    ''' match inside is passed over for later siblings, and Nothing comes back when no child
    ''' matches.
    ''' </summary>
    Private Function FindControll(ByVal ctl As Control, ByVal rc As Rectangle) As Control
        Dim cntrlr As Rectangle
        FindControll = Nothing

        For i As Integer = 0 To ctl.Controls.Count - 1
            cntrlr = ctl.Controls(i).RectangleToScreen(ctl.Controls(i).ClientRectangle)
            If cntrlr.IntersectsWith(rc) Then
                If ctl.Controls(i).Controls.Count > 0 Then
                    Dim subControl As Control = FindControll(ctl.Controls(i), rc)
                    If subControl Is Nothing Then
                        If ctl.Controls(i).Visible Then
                            FindControll = ctl.Controls(i)
                            Exit For
                        End If
                    Else
                        If subControl.Visible Then
                            FindControll = subControl
                            Exit For
                        End If
                    End If
                Else
                    If ctl.Controls(i).Visible Then
                        FindControll = ctl.Controls(i)
                        Exit For
                    End If
                End If
            End If
        Next

    End Function
End Class
