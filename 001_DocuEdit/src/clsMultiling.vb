' Translates the visible texts of Windows Forms windows, menus, toolbars and list view headers
' into the current language, with database tables as the dictionary. TrasWindow and TransMenue
' walk a control or menu tree and pass each text, under a key built from its form and control, to
' Elemente. Elemente caches the key-to-translation rows of one form in dtForm and registers
' unknown keys. TranslateText finds or creates the dictionary entry for a source text and leaves
' its id in LastTextID, which Elemente then writes into the new key row.
Option Explicit On 
Option Strict On

Imports System.Data.OleDb
Imports System.Windows.Forms
Imports DocuEdit.modStart
Public Class clsMultiling
    ''' <summary>
    ''' Column suffix of the language to read, so 2 selects Multiling column T2; each public entry
    ''' point refreshes it from getSprache() before translating.
    ''' </summary>
    Private TranslateIn As Integer = Cnf.SystemSpracheNummer
    Private mFormName As String
    ''' <summary>
    ''' Form whose rows are currently held in dtForm; when it differs from mFormName, Elemente
    ''' reloads the cache.
    ''' </summary>
    Private LodedFormName As String
    ''' <summary>
    ''' Set by TranslateText to the id of the text it matched or inserted, and read right afterwards
    ''' by Elemente.
    ''' </summary>
    Private LastTextID As Integer
    Private dtForm As DataTable
    Public Sub New()
        If Not IsNothing(Cnf) Then
            ' The net effect is that TranslateIn is replaced only when getSprache() is nonzero.
            If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 Then
                If getSprache() <> 0 Then
                    TranslateIn = getSprache()
                End If
            End If
        End If

    End Sub
    Public Sub TransMenue(ByVal menu As MainMenu, ByVal Formname As String)
        ' Because And binds tighter than Or, this is true exactly when getSprache() is nonzero, so
        ' language 0 leaves the menu unchanged.
        If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            mFormName = Formname
            ' mFormName must be set before the walk, since Elemente keys its cache and its inserts
            ' on it.
            AllMenuControls(menu.MenuItems)
            If Not dtForm Is Nothing Then
                dtForm.Dispose()
            End If
        End If
    End Sub
    Public Sub TrasWindow(ByVal Fenster As Form)
        If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            mFormName = Fenster.Name
            ' A window whose Tag contains "NOMULT" keeps its title but its controls are still
            ' translated.
            If InStr(CType(Fenster.Tag, String), "NOMULT") < 1 Then
                Fenster.Text = TransText(Fenster.Text)
            End If
            AllControls(Fenster.Controls)
            If Not dtForm Is Nothing Then
                dtForm.Dispose()
            End If
        End If

    End Sub
    Private Sub AllMenuControls(ByRef Ctrls As Menu.MenuItemCollection)
        For Each mi As MenuItem In Ctrls
            If mi.Text.Length > 0 And mi.Text <> "-" Then
                ' The key is the text plus position, e.g. "Datei/M0" for the first item, so a
                ' renamed item gets a new key.
                mi.Text = Elemente(mi.Text & "/M" & mi.Index.ToString, mi.Text)
            End If
            AllMenuControls(mi.MenuItems)
        Next
    End Sub
    Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)
        Dim Toolbutton As ToolBarButton
        For Each ctrl As Control In Ctrls
            ' Input controls are skipped so that user data in them is not replaced by dictionary
            ' text.
            If Not TypeOf (ctrl) Is TextBox And Not TypeOf (ctrl) Is ComboBox And Not TypeOf (ctrl) Is DateTimePicker And Not TypeOf (ctrl) Is UniNum.UniNum And Not TypeOf (ctrl) Is UniNum.UniDate Then
                If InStr(CType(ctrl.Tag, String), "NOMULT") < 1 Then
                    If ctrl.Text.Length > 0 Then
                        ' Unlike menu items, controls are keyed by their Name, so the key survives
                        ' a change of the source text.
                        ctrl.Text = Elemente(ctrl.Name, ctrl.Text)
                    End If
                    If TypeOf (ctrl) Is ToolBar Then
                        Dim TooL As ToolBar = CType(ctrl, ToolBar)
                        For Each Toolbutton In TooL.Buttons
                            Dim FensterName As String = ""
                            Dim buttontext As String = ""
                            If ctrl.Name = "" Then
                                ' Unnamed toolbars are keyed by the button's image index, e.g.
                                ' "NoName3", so two such toolbars with the same index share keys.
                                FensterName = "NoName" & Toolbutton.ImageIndex.ToString()
                            Else
                                FensterName = ctrl.Name
                            End If
                            If Toolbutton.Text.Length > 0 Then
                                buttontext = Toolbutton.Text
                                Toolbutton.Text = Elemente(FensterName & "/B" & buttontext, Toolbutton.Text)
                            End If

                            If Toolbutton.ToolTipText.Length > 0 Then
                                ' buttontext stays empty when the button has no text, which gives
                                ' a key such as "tbMain/T".
                                Toolbutton.ToolTipText = Elemente(FensterName & "/T" & buttontext, Toolbutton.ToolTipText)
                            End If

                            If Toolbutton.DropDownMenu IsNot Nothing Then
                                Dim mi As MenuItem
                                For Each mi In Toolbutton.DropDownMenu.MenuItems
                                    If mi.Text.Length > 0 And mi.Text <> "-" Then
                                        Dim tagStr As String = ""
                                        If Toolbutton.Tag Is Nothing Then
                                            tagStr = ""

                                        Else
                                            tagStr = Toolbutton.Tag.ToString()
                                        End If
                                        ' The button's Tag is appended so that drop-down items of
                                        ' different buttons on one toolbar get distinct keys, e.g.
                                        ' "tbMain/Bc1Export".
                                        mi.Text = Elemente(ctrl.Name + "/Bc" + mi.Index.ToString() + tagStr, mi.Text)
                                    End If
                                Next

                            End If
                        Next
                    End If
                    If TypeOf (ctrl) Is ListView Then
                        Dim List As ListView = CType(ctrl, ListView)
                        Dim hd As ColumnHeader
                        For Each hd In List.Columns
                            If hd.Text.Length > 0 Then
                                ' Column keys have no separator, e.g. "lvListCh2" for the third
                                ' column.
                                hd.Text = Elemente(ctrl.Name & "Ch" & hd.Index.ToString(), hd.Text)
                            End If
                        Next
                    End If
                End If
            End If
            ' Children are visited even when the parent was skipped or marked NOMULT.
            AllControls(ctrl.Controls)
        Next
    End Sub
    Private Function getSprache() As Integer
        ' Falls back to the system language when no user language is set.
        If Not IsNothing(Cnf.UserSprache) Then
            Return Cnf.UserSprache
        Else
            Return Cnf.SystemSpracheNummer
        End If
    End Function
    Private Function Elemente(ByVal ControlName As String, ByVal cText As String) As String
        Dim sqlString As String
        Dim RetString As String = ""
        If LodedFormName <> mFormName Then
            If Not dtForm Is Nothing Then
                dtForm.Clear()
            End If
            ' The right join also returns key rows whose TextID has no Multiling row; those come
            ' back with a null text and fall back to cText below.
            sqlString = "SELECT M.T" & TranslateIn & " , Me.ControlName FROM Multiling AS M RIGHT JOIN MultilingElemente AS Me ON M.Text_ID = Me.TextID " & _
            "WHERE Me.FormName ={$};"
            sqlString = ConSys.ImplantSQL(sqlString, mFormName)
            dtForm = ConSys.TableRead("Form", sqlString, True)
            LodedFormName = mFormName
        End If

        ' Single quotes are doubled so that a key such as "Kunde's/M0" does not break the
        ' DataTable filter expression.
        Dim rows() As DataRow = dtForm.Select("ControlName = '" & Replace(ControlName, "'", "''") & "'")
        Dim dr As DataRow
        If rows.GetUpperBound(0) > -1 Then
            dr = rows(0)
            If Not IsDBNull(dr.Item(0)) Then
                RetString = CType(dr.Item(0), String)
            Else
                RetString = ""
            End If
            If RetString.Length = 0 Then
                RetString = cText
            End If
        Else
            ' TranslateText must run before the insert, because it sets LastTextID, which links
            ' the new key row to its text.
            RetString = TranslateText(cText)
            sqlString = "INSERT INTO MultilingElemente(FormName, ControlName, TextID) VALUES({$},{$},{#});"
            sqlString = ConSys.ImplantSQL(sqlString, mFormName, ControlName, LastTextID)
            ConSys.ExecuteNQ(sqlString)
            ' Adding the row to the cache stops a second insert when the same key occurs again in
            ' this form.
            dtForm.Rows.Add(RetString, ControlName)
        End If
        Return RetString
    End Function
    Public Function TransText(ByVal GermanText As String) As String
        Dim ReturnString As String = GermanText
        If getSprache() <> 0 Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            Return TranslateText(ReturnString)
        End If
        Return ReturnString

    End Function
    Private Function TranslateText(ByVal GText As String) As String
        Dim SqlString As String
        Dim InsertNew As Integer
        Dim rdr As OleDbDataReader
        Dim retstring As String = ""
        ' An empty text returns "" without a database access and leaves LastTextID unchanged.
        If GText.Length > 0 Then
            InsertNew = 0
            Dim HashVal As Integer = GText.GetHashCode

            ' The hash only narrows the search; the loop below compares T0 with the text itself,
            ' so texts sharing a hash are told apart.
            SqlString = "SELECT Text_ID, T0, T" & TranslateIn & " FROM Multiling WHERE HashCode =" & HashVal.ToString & ";"

            rdr = ConSys.ReaderRead(SqlString)
            InsertNew = 0
            While rdr.Read
                ' LastTextID is overwritten for every row read, so after the loop it holds the
                ' matched id, or is replaced below when nothing matched.
                LastTextID = ClsFuncLib.GetInt(0, rdr)
                Dim tmpstr As String = ClsFuncLib.GetString(1, rdr)
                If tmpstr = GText Then
                    retstring = ClsFuncLib.GetString(2, rdr)
                    InsertNew = 1
                    If retstring.Length = 0 Then
                        retstring = GText
                    End If
                    Exit While
                End If
            End While
            ConSys.ReaderClos(rdr)
            If InsertNew = 0 Then
                SqlString = "SELECT MAX(Text_ID) FROM Multiling;"
                ' New ids are one above the current maximum, e.g. 41 when the highest is 40.
                LastTextID = ConSys.ExecuteSCInt(SqlString) + 1
                ' A newly added text has no translation yet, so the source text itself is
                ' returned.
                retstring = GText
                SqlString = "INSERT INTO Multiling(Text_ID, HashCode, T0) VALUES({#},{#},{$});"
                SqlString = ConSys.ImplantSQL(SqlString, LastTextID, HashVal, GText)
                ConSys.ExecuteNQ(SqlString)
            End If
        End If
        Return retstring
    End Function
    ''' <summary>
    ''' Returns the id of an exact T0 match, or 0 when the text is not in the dictionary; nothing is
    ''' inserted.
    ''' </summary>
    Public Function GetTextID(ByVal FindText As String) As Integer
        Dim ReturnIndex As Integer = 0
        Dim SqlString As String
        Dim rdr As OleDbDataReader
        Dim HashVal As Integer = FindText.GetHashCode
        SqlString = "SELECT T0, Text_ID FROM Multiling WHERE HashCode =" & HashVal.ToString & ";"
        ReturnIndex = 0
        rdr = ConSys.ReaderRead(SqlString)
        While rdr.Read
            Dim tmpstr As String = ClsFuncLib.GetString(0, rdr)
            If tmpstr = FindText Then
                ReturnIndex = ClsFuncLib.GetInt(1, rdr)
                Exit While
            End If
        End While
        ConSys.ReaderClos(rdr)
        Return ReturnIndex
    End Function
    ''' <summary>
    ''' Reads column T{Sprache} of one entry and falls back to the source text T0 when that is
    ''' empty; Index 0 or below returns "" without a query.
    ''' </summary>
    Public Function GetText(ByVal Index As Integer, Optional ByVal Sprache As Integer = 0) As String
        Dim sqlString As String
        Dim rdr As OleDbDataReader
        Dim ReturnString As String = ""
        If Index > 0 Then
            sqlString = "SELECT T0, T" & Sprache.ToString() & " FROM Multiling WHERE Text_ID =" & Index.ToString() & ";"
            rdr = ConSys.ReaderRead(sqlString)
            While rdr.Read
                Dim DText As String = ClsFuncLib.GetString(0, rdr)
                Dim Ltext As String = ClsFuncLib.GetString(0, rdr)
                ReturnString = ClsFuncLib.GetString(1, rdr)
                If ReturnString = "" Then
                    ReturnString = DText
                End If
            End While
            ConSys.ReaderClos(rdr)
        End If
        Return ReturnString
    End Function
    ''' <summary>
    ''' Searches the children of ctl recursively for a visible control whose screen rectangle
    ''' intersects rc. When a visible match is found inside a child's own children, ctl itself is
    ''' returned rather than that nested control; Nothing means no visible child intersects.
    ''' </summary>
    Private Function FindControll(ByVal ctl As Control, ByVal rc As System.Drawing.Rectangle) As Control
        Dim retControll As Control = Nothing
        For i As Integer = 0 To ctl.Controls.Count - 1
            Dim ctlRect As Rectangle = ctl.Controls.Item(i).RectangleToScreen(ctl.Controls.Item(i).ClientRectangle)
            If ctlRect.IntersectsWith(rc) Then
                If ctl.Controls.Item(i).Controls.Count > 0 Then
                    Dim c As Control = FindControll(ctl.Controls.Item(i), rc)
                    If c Is Nothing Then
                        If ctl.Controls.Item(i).Visible Then
                            retControll = ctl.Controls.Item(i)
                            Exit For
                        End If
                    Else
                        If c.Visible Then
                            retControll = ctl
                            Exit For
                        End If
                    End If
                Else
                    If ctl.Controls.Item(i).Visible Then
                        retControll = ctl.Controls.Item(i)
                        Exit For
                    End If
                End If
            End If
        Next
        Return retControll
    End Function
End Class
