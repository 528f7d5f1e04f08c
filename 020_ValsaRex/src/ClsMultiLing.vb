' Translates the texts of Windows Forms windows and menus into the current language through two
' tables. Multiling holds each source text in T0, its HashCode and one column T<n> per language,
' and MultilingElemente maps a form and control key to a Text_ID. TrasWindow and TransMenue set
' mFormName and walk the control or menu tree, sending each text to Elemente, which caches the
' form's mappings in dtForm. Unknown keys go to TranslateText, which finds texts by hash plus
' exact comparison, inserts unseen ones and leaves their Text_ID in LastTextID for Elemente to
' store.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms

Public Class clsMultiling

    ''' <summary>
    ''' Language number n that selects column T&lt;n&gt;. It starts as the system language and is
    ''' refreshed from getSprache before every translation pass.
    ''' </summary>
    Private TranslateIn As Integer = Cnf.SystemSpracheNummer
    Private mFormName As String
    Private LodedFormName As String
    ''' <summary>
    ''' Set by TranslateText to the Text_ID it matched or inserted, and read by Elemente right
    ''' afterwards for its MultilingElemente insert, so the two calls must stay in that order.
    ''' </summary>
    Private LastTextID As Integer
    Private dtForm As DataTable


    ''' <summary>
    ''' TranslateIn changes only when getSprache returns a non-zero language; otherwise the
    ''' initializer's system language stays.
    ''' </summary>
    Public Sub New()
        If Not IsNothing(Cnf) Then
            If (getSprache() <> 0) Or Cnf.SystemSpracheNummer <> 0 Then
                If getSprache() <> 0 Then
                    TranslateIn = getSprache()
                End If
            End If
        End If
    End Sub

    Public Sub TransMenue(ByVal menu As MainMenu, ByVal Formname As String)
        ' And binds tighter than Or, so this reads A Or (B And A) with A = getSprache() <> 0,
        ' which is true exactly when A is. When getSprache returns 2 the menu is translated; when
        ' it returns 0 nothing happens.
        If (getSprache() <> 0) Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            mFormName = Formname
            AllMenuControls(menu.MenuItems)

            If Not dtForm Is Nothing Then
                dtForm.Dispose()
            End If
        End If
    End Sub
    Public Sub TrasWindow(ByVal Fenster As Form)
        If (getSprache() <> 0) Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            mFormName = Fenster.Name


            ' A Tag containing "NOMULT" keeps the original caption. InStr yields 0 for a missing
            ' Tag, so untagged windows are translated.
            If InStr(Fenster.Tag, "NOMULT") < 1 Then
                Fenster.Text = TransText(Fenster.Text)
            End If


            AllControls(Fenster.Controls)

            If Not dtForm Is Nothing Then
                dtForm.Dispose()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Menu keys are the item text plus "/M" and its index, such as "Datei/M0". Separators ("-")
    ''' and empty items keep their text, yet their submenus are still walked.
    ''' </summary>
    Private Sub AllMenuControls(ByRef Ctrls As Menu.MenuItemCollection)
        For Each ctrl As MenuItem In Ctrls
            If ctrl.Text.Length > 0 And ctrl.Text <> "-" Then
                ctrl.Text = Elemente(ctrl.Text + "/M" + ctrl.Index.ToString, ctrl.Text)
            End If

            AllMenuControls(ctrl.MenuItems)
        Next
    End Sub

    Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)
        Dim Fensterbezeichnung As String
        Dim Tooltipp As String

        For Each HControl As Control In Ctrls

            ' Input controls are passed over so their current contents are not replaced.
            If Not TypeOf (HControl) Is TextBox And _
              Not TypeOf (HControl) Is ComboBox And _
              Not TypeOf (HControl) Is DateTimePicker And _
                Not TypeOf (HControl) Is UniNum.UniNum And _
                Not TypeOf (HControl) Is UniNum.UniDate Then


                If InStr(HControl.Tag, "NOMULT") < 1 Then
                    If HControl.Text.Length > 0 Then
                        HControl.Text = Elemente(HControl.Name, HControl.Text)
                    End If

                    If TypeOf (HControl) Is ToolBar Then
                        Dim ctrlToolBar As ToolBar
                        ctrlToolBar = HControl
                        For Each TheButton As ToolBarButton In ctrlToolBar.Buttons
                            Fensterbezeichnung = ""
                            Tooltipp = ""
                            If HControl.Name = "" Then
                                Fensterbezeichnung = "NoName" + TheButton.ImageIndex.ToString
                            Else
                                Fensterbezeichnung = HControl.Name
                            End If
                            If TheButton.Text.Length > 0 Then
                                Tooltipp = TheButton.Text
                                ' Both keys end in the original button text, such as
                                ' "tbMain/BSave" and "tbMain/TSave". A button without text gets a
                                ' tooltip key ending in "/T".
                                TheButton.Text = Elemente(Fensterbezeichnung + "/B" + Tooltipp, TheButton.Text)
                            End If
                            If TheButton.ToolTipText.Length > 0 Then
                                TheButton.ToolTipText = Elemente(Fensterbezeichnung + "/T" + Tooltipp, TheButton.ToolTipText)
                            End If

                            If Not TheButton.DropDownMenu Is Nothing Then
                                For Each ctrl As MenuItem In TheButton.DropDownMenu.MenuItems

                                    If ctrl.Text.Length > 0 And ctrl.Text <> "-" Then
                                        Dim ButtonName As String = ""
                                        If TheButton.Tag Is Nothing Then ButtonName = "" Else ButtonName = TheButton.Tag.ToString
                                        ' Drop-down item keys join the toolbar name, "/Bc", the
                                        ' item index and the button's Tag text, such as
                                        ' "tbMain/Bc1Print".
                                        ctrl.Text = Elemente(HControl.Name + "/Bc" + ctrl.Index.ToString + ButtonName, ctrl.Text)
                                    End If

                                Next

                            End If
                        Next
                    End If

                    If TypeOf (HControl) Is ListView Then
                        Dim listControl As ListView
                        listControl = HControl
                        For Each Column As ColumnHeader In listControl.Columns
                            If Column.Text.Length > 0 Then
                                ' Column keys have no slash: the name, "Ch" and the column index,
                                ' such as "lvListCh2".
                                Column.Text = Elemente(HControl.Name + "Ch" + Column.Index.ToString, Column.Text)
                            End If
                        Next
                    End If

                End If
            End If
            ' The recursion sits outside both checks, so children of skipped input controls and of
            ' NOMULT-tagged containers are still translated.
            AllControls(HControl.Controls)
        Next
    End Sub


    Private Function getSprache() As Integer
        If Not IsNothing(Cnf.UserSprache) Then
            Return Cnf.UserSprache
        Else
            Return Cnf.SystemSpracheNummer
        End If
    End Function
    ''' <summary>
    ''' Returns the translation stored for ControlName on the current form, or cText when that
    ''' translation is empty or null. For a key not yet mapped, it records the mapping and returns
    ''' the result of TranslateText.
    ''' </summary>
    Private Function Elemente(ByVal ControlName As String, ByVal cText As String) As String
        Dim re As String = ""
        Dim ergString As String
        Dim Zeile As DataRow
        Dim tmpDataRows() As DataRow
        ' LodedFormName holds the form whose rows are in dtForm. The table is reloaded only when
        ' mFormName differs, so all keys of one window are answered from a single query.
        If LodedFormName <> mFormName Then
            If Not dtForm Is Nothing Then
                dtForm.Clear()
            End If
            ' The RIGHT JOIN keeps elements whose TextID has no Multiling row. Their first column
            ' is DBNull and later yields cText.
            ergString = "SELECT M.T" + CType(TranslateIn, String) + " , Me.ControlName FROM Multiling AS M RIGHT JOIN MultilingElemente AS Me ON M.Text_ID = Me.TextID WHERE Me.FormName ={$};"
            ergString = ConSys.ImplantSQL(ergString, mFormName)
            dtForm = ConSys.TableRead("Form", ergString, True)
            LodedFormName = mFormName
        End If


        ' Single quotes are doubled for the DataTable filter, so the key Kunde's becomes
        ' 'Kunde''s' in the expression. Only the first matching row is used.
        tmpDataRows = dtForm.Select("ControlName = '" + ControlName.Replace("'", "''") + "'")

        If tmpDataRows.GetUpperBound(0) > -1 Then
            Zeile = tmpDataRows(0)
            If Not IsDBNull(Zeile(0)) Then
                re = Zeile(0)
            Else
                re = ""
            End If
            If re.Length = 0 Then
                re = cText
            End If


        Else
            ' TranslateText runs first because it sets LastTextID, which the insert below links to
            ' this form and key.
            re = TranslateText(cText)

            ergString = "INSERT INTO MultilingElemente(FormName, ControlName, TextID) VALUES({$},{$},{#});"
            ergString = ConSys.ImplantSQL(ergString, mFormName, ControlName, LastTextID)
            ConSys.ExecuteNQ(ergString)

        End If

        Return re
    End Function

    ''' <summary>
    ''' Public entry for translating a single text. When getSprache returns 0, the input comes back
    ''' unchanged and the database is not touched.
    ''' </summary>
    Public Function TransText(ByVal GermanText As String) As String
        Dim reString As String = GermanText
        If (getSprache() <> 0) Or Cnf.SystemSpracheNummer <> 0 And getSprache() <> 0 Then
            TranslateIn = getSprache()
            reString = TranslateText(reString)
        End If
        Return reString
    End Function


    ''' <summary>
    ''' Empty input returns "" without a query. Otherwise it returns T&lt;n&gt; for the matching
    ''' text, the input itself when that column is empty, or the input after inserting it as a new
    ''' untranslated row.
    ''' </summary>
    Private Function TranslateText(ByVal GText As String) As String

        Dim re As String = ""
        Dim ergString As String


        If GText.Length > 0 Then
            Dim Ok As Integer = 0
            ' The hash only narrows the query. Different strings can share one, so the loop
            ' compares T0 with the text exactly.
            Dim HashCode As Int32 = GText.GetHashCode

            ergString = "SELECT Text_ID, T0, T" + CType(TranslateIn, String) + " FROM Multiling WHERE HashCode =" + HashCode.ToString + ";"
            Dim sqlDR As OleDbDataReader = ConSys.ReaderRead(ergString)
            Dim ReadText As String
            Ok = 0

            While sqlDR.Read
                ' LastTextID is overwritten for every row read, so it ends on the matched row
                ' because the loop exits there.
                LastTextID = ClsFuncLib.GetInt(0, sqlDR)
                ReadText = ClsFuncLib.GetString(1, sqlDR)
                If ReadText = GText Then
                    re = ClsFuncLib.GetString(2, sqlDR)
                    Ok = 1
                    If re.Length <> 0 Then
                        Exit While
                    Else
                        re = GText
                        Exit While
                    End If
                End If
            End While
            ConSys.ReaderClos(sqlDR)

            If Ok = 0 Then
                ergString = "SELECT MAX(Text_ID) FROM Multiling;"
                ' A new id is the current maximum plus one: with MAX(Text_ID) = 41 the text is
                ' stored as 42 with T0 only, and LastTextID holds 42 for the caller.
                LastTextID = ConSys.ExecuteSCInt(ergString) + 1
                re = GText
                ergString = "INSERT INTO Multiling(Text_ID, HashCode, T0) VALUES({#},{#},{$});"
                ergString = ConSys.ImplantSQL(ergString, LastTextID, HashCode, GText)
                ConSys.ExecuteNQ(ergString)

            End If
        End If
        Return re
    End Function

    ''' <summary>
    ''' Returns the Text_ID whose T0 equals FindText exactly, or 0 when none matches.
    ''' </summary>
    Public Function GetTextID(ByVal FindText As String) As Integer
        Dim re As Integer = 0
        Dim ergString As String

        Dim HashCode As Int32 = FindText.GetHashCode
        ergString = "SELECT T0, Text_ID FROM Multiling WHERE HashCode =" + HashCode.ToString + ";"
        Dim sqlDR As OleDbDataReader = ConSys.ReaderRead(ergString)
        Dim ReadText As String
        re = 0

        While sqlDR.Read

            ReadText = ClsFuncLib.GetString(0, sqlDR)
            If ReadText = FindText Then
                re = ClsFuncLib.GetInt(1, sqlDR)
                Exit While
            End If
        End While
        ConSys.ReaderClos(sqlDR)


        Return re
    End Function


    ''' <summary>
    ''' An Index of 0 or below returns "" without a query. A null or empty T&lt;Sprache&gt; falls
    ''' back to T0, so GetText(5) with the default Sprache 0 reads T0 twice and returns it.
    ''' </summary>
    Public Function GetText(ByVal Index As Integer, Optional ByVal Sprache As Integer = 0) As String
        Dim re As String = ""
        Dim ggText As String
        If Index > 0 Then
            Dim ergString As String
            ergString = "SELECT T0, T" + Sprache.ToString + " FROM Multiling WHERE Text_ID =" + Index.ToString + ";"
            Dim sqlDR As OleDbDataReader = ConSys.ReaderRead(ergString)
            Try
                While sqlDR.Read
                    ggText = sqlDR.GetString(0)
                    If sqlDR.IsDBNull(1) Then re = "" Else re = sqlDR.GetString(1)
                    If re = "" Then re = ggText

                End While
            Finally
                ConSys.ReaderClos(sqlDR)
            End Try
        End If
        Return re
    End Function
    ''' <summary>
    ''' Recursively looks for a visible child of ctl whose screen rectangle intersects rc, so rc
    ''' must be in screen coordinates. The first intersecting child in Controls order wins, and a
    ''' child with children is returned itself when nothing inside it matches.
    ''' </summary>
    Private Function FindControll(ByVal ctl As Control, ByVal rc As Rectangle) As Control
        Dim Controlrec As Rectangle
        Dim ReCtrl As Control = Nothing
        For i As Integer = 0 To ctl.Controls.Count - 1


            Controlrec = ctl.Controls(i).RectangleToScreen(ctl.Controls(i).ClientRectangle)

            If Controlrec.IntersectsWith(rc) Then
                If ctl.Controls(i).Controls.Count > 0 Then
                    Dim TheControl As Control

                    TheControl = FindControll(ctl.Controls(i), rc)
                    If TheControl Is Nothing Then
                        If Not ctl.Controls(i).Visible Then
                            Continue For
                        End If

                        ReCtrl = ctl.Controls(i)
                        Exit For
                    Else
                        ' When the nested search finds a visible control, the result is ctl, the
                        ' container being searched, not the nested control. An invisible result
                        ' lets the loop try the next child.
                        If TheControl.Visible Then
                            ReCtrl = ctl
                            Exit For
                        End If
                    End If
                Else
                    If Not ctl.Controls(i).Visible Then
                        Continue For
                    End If

                    ReCtrl = ctl.Controls(i)
                    Exit For
                End If

            End If


        Next
        Return ReCtrl
    End Function
End Class
