' Translates Windows Forms captions, menus, toolbar buttons, tooltips and list-view headers into
' the user's language, using two database tables. Multiling holds one row per source text with a
' T<n> column per language, and MultilingElemente links a form and control key to a Text_ID.
' TrasWindow and TransMenue walk the control or menu tree recursively and hand each key and text
' to Elemente, which caches the form's links in a DataTable. Texts found in neither table are
' inserted on first use: TranslateText sets LastTextID, which Elemente then stores.
Option Strict Off
Imports System.Windows.Forms
Imports System.Drawing

Public Class clsMultiling


	''' <summary>
	''' Language number spliced into the column name T&lt;n&gt;; 0 selects the source-text column
	''' T0.
	''' </summary>
	Private TranslateIn As Integer
	Private mFormName As String
	''' <summary>
	''' Form name and language that dtForm was loaded for; Elemente reloads whenever either differs
	''' from the current values.
	''' </summary>
	Private LodedFormName As String
	Private LodedSprache As Integer
	''' <summary>
	''' Written by TranslateText and read by Elemente's insert, so TranslateText must run just
	''' before that insert.
	''' </summary>
	Private LastTextID As Integer
	''' <summary>
	''' Cached rows of (T&lt;lang&gt; translation, ControlName) for the current form.
	''' </summary>
	Private dtForm As DataTable

	''' <summary>
	''' Multiling, für die Benutzerabfragen
	''' </summary>
	''' <remarks></remarks>
	Sub New()
		TranslateIn = Cnf.SystemSpracheNummer

		' The test holds only when getSprache is nonzero, because the second operand already
		' requires it.
		If Not IsNothing(Cnf) AndAlso ((Me.getSprache <> 0 Or Cnf.SystemSpracheNummer <> 0) AndAlso Me.getSprache <> 0) Then
			' Übersetzen AUS der Benutzersprache
			TranslateIn = Me.getSprache
		End If

	End Sub


	Public Sub TransMenue(ByVal menu As MainMenu, ByVal Formname As String)
		Dim i As Integer

		' And binds tighter than Or, so this reduces to getSprache <> 0; with language 0 the menu
		' keeps its texts.
		If (Me.getSprache <> 0 Or Cnf.SystemSpracheNummer <> 0 And Me.getSprache <> 0) Then
			' Übersetzen
			TranslateIn = Me.getSprache
			Me.mFormName = Formname
			Me.AllMenuControls(menu.MenuItems)
			If Not (dtForm Is Nothing) Then dtForm.Dispose()
		End If

	End Sub


	Public Sub TrasWindow(ByVal Fenster As Form)
		Dim i As Integer

		If (Me.getSprache <> 0 Or Cnf.SystemSpracheNummer <> 0 And Me.getSprache <> 0) Then
			' Übersetzen
			TranslateIn = Me.getSprache
			' Store FormName !!!
			Me.mFormName = Fenster.Name

			' InStr returns 0 when NOMULT is absent, so the title is translated by its text alone,
			' not by a control key.
			If InStr(Fenster.Tag, "NOMULT") < 1 Then Fenster.Text = Me.TransText(Fenster.Text)
			Me.AllControls(Fenster.Controls)
			If Not (dtForm Is Nothing) Then dtForm.Dispose()
		End If

	End Sub

	' Translate alle Menüitems und deren Untermenüs
	Private Sub AllMenuControls(ByRef Ctrls As System.Windows.Forms.Menu.MenuItemCollection)

		For Each ctl As MenuItem In Ctrls
			If ctl.Text.Length > 0 And ctl.Text <> "-" Then
				' Key is text plus position in the parent menu, e.g. "Datei/M0" for a first item
				' "Datei".
				ctl.Text = Me.Elemente(ctl.Text & "/M" & ctl.Index.ToString, ctl.Text)
			End If
			Me.AllMenuControls(ctl.MenuItems)
		Next
	End Sub

	Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)
		Dim ctl As Control


		For Each ctl In Ctrls
			' Text of these input controls is never rewritten, but their children are still
			' visited below.
			If Not TypeOf (ctl) Is TextBox And Not TypeOf (ctl) Is ComboBox And Not TypeOf (ctl) Is DateTimePicker And Not TypeOf (ctl) Is UniNum.UniNum And Not TypeOf (ctl) Is UniNum.UniDate Then
				' Nicht übersetzen
				If InStr(CStr(ctl.Tag), "NOMULT") < 1 Then
					' Alles übersetzen
					If ctl.Text.Length > 0 Then
						ctl.Text = Me.Elemente(ctl.Name, ctl.Text)
					End If
					If TypeOf (ctl) Is System.Windows.Forms.ToolBar Then
						' Toobar
						Dim Tb As ToolBar
						Dim Tbb As ToolBarButton
						Tb = CType(ctl, ToolBar)
						Dim cname As String
						Dim cnt As String
						For Each Tbb In Tb.Buttons
							cname = ""
							cnt = ""
							' Unnamed toolbars are keyed by each button's image index, e.g.
							' "NoName3".
							If ctl.Name = "" Then
								cname = "NoName" & Tbb.ImageIndex.ToString
							Else
								cname = ctl.Name
							End If
							If Tbb.Text.Length > 0 Then
								cnt = Tbb.Text
								' Key example: toolbar tbMain, button "Speichern" gives
								' "tbMain/BSpeichern".
								Tbb.Text = Me.Elemente(cname & "/B" & cnt, Tbb.Text)
							Else
								cnt = Tbb.Name
							End If
							' Buttons without text are keyed by their name, e.g. cname & "/TtbbSave".
							If Tbb.ToolTipText.Length > 0 Then
								Tbb.ToolTipText = Me.Elemente(cname & "/T" & cnt, Tbb.ToolTipText)
							End If
							If Not Tbb.DropDownMenu Is Nothing Then
								Dim mi As MenuItem
								Dim add As String
								For Each mi In Tbb.DropDownMenu.MenuItems
									If mi.Text.Length > 0 And mi.Text <> "-" Then
										add = ""
										If Tbb.Tag Is Nothing Then
											add = ""
										Else
											add = Tbb.Tag.ToString
										End If
										' Uses the toolbar's own name rather than cname, plus the
										' button Tag, e.g. "tbMain/Bc1Export" for item 1 under a
										' button tagged Export.
										mi.Text = Me.Elemente(ctl.Name & "/Bc" & mi.Index.ToString & add, mi.Text)
									End If

								Next
							End If


						Next
					End If

					' Liste
					If TypeOf (ctl) Is System.Windows.Forms.ListView Then
						Dim ch As System.Windows.Forms.ColumnHeader
						Dim lv As System.Windows.Forms.ListView
						lv = CType(ctl, System.Windows.Forms.ListView)
						For Each ch In lv.Columns
							If ch.Text.Length > 0 Then
								' No separator before Ch, e.g. "lvKundenCh2" for the third column.
								ch.Text = Me.Elemente(ctl.Name & "Ch" & ch.Index.ToString, ch.Text)
							End If
						Next
					End If
				End If

			End If
			' Alle Unter-Controls prüfen
			Me.AllControls(ctl.Controls)

		Next

	End Sub

	' Übersetzungssprache ermitteln
	Private Function getSprache() As Integer
		If Not IsNothing(Cnf.UserSprache) Then
			Return Cnf.UserSprache
		Else
			Return Cnf.SystemSpracheNummer
		End If
	End Function


	' Rückgabewert übersetzter Element Text
	Private Function Elemente(ByVal ControlName As String, ByVal cText As String) As String
		Dim Sqls As String
		Dim ds As DataRow()
		Dim r As DataRow
		Dim ret As String = ""

		' The table is cached per form and reloaded only when the form name or the language changes.
		If Me.LodedFormName <> Me.mFormName Or LodedSprache <> TranslateIn Then
			If Not dtForm Is Nothing Then dtForm.Clear()
			' RIGHT JOIN keeps links whose Multiling row is missing; their translation column is
			' null.
			Sqls = "SELECT M.T" & CStr(TranslateIn) & " , Me.ControlName FROM Multiling AS M RIGHT JOIN MultilingElemente AS Me ON M.Text_ID = Me.TextID WHERE Me.FormName ={$};"
			Sqls = ConSys.ImplantSQL(Sqls, Me.mFormName)
			dtForm = ConSys.TableRead("Form", Sqls, True)
			LodedFormName = Me.mFormName
			LodedSprache = TranslateIn
		End If

		' Single quotes are doubled so names containing them do not break the Select filter.
		ds = dtForm.Select("ControlName = '" & ControlName.Replace("'", "''") & "'")
		If (ds.GetUpperBound(0) > -1) Then
			r = ds(0)
			If Not IsDBNull(r(0)) Then
				ret = CStr(r(0))
			Else
				ret = ""
			End If
			' A null or empty translation falls back to the control's current text.
			If ret.Length = 0 Then ret = cText
		Else
			' Neuer Eintrag

			ret = Me.TranslateText(cText)
			Sqls = "INSERT INTO MultilingElemente(FormName, ControlName, TextID) VALUES({$},{$},{#});"
			Sqls = ConSys.ImplantSQL(Sqls, Me.mFormName, ControlName, Me.LastTextID)
			ConSys.ExecuteNQ(Sqls)
			' Column order matches the SELECT (translation, ControlName), so repeated keys on this
			' form hit the cache instead of inserting again.
			dtForm.Rows.Add(ret, ControlName)
		End If

		'' Rückgabewert
		Return ret

	End Function


	Public Function TransText(ByVal GermanText As String) As String
		Dim Gtext As String = GermanText

		If (Me.getSprache <> 0 Or Cnf.SystemSpracheNummer <> 0 And Me.getSprache <> 0) Then
			' Übersetzen
			TranslateIn = Me.getSprache
			Return Me.TranslateText(Gtext)
		Else
			Return Gtext
		End If

	End Function

	Private Function TranslateText(ByVal GText As String) As String
		Dim HashCode As Integer
		Dim DrMsg As OleDb.OleDbDataReader
		Dim Sqls As String
		Dim txt As String
		Dim found As Integer

		txt = ""
		If GText.Length > 0 Then
			found = 0
			' The hash only narrows the candidate rows; the exact comparison with T0 below decides
			' the match.
			HashCode = GText.GetHashCode
			Sqls = "SELECT Text_ID, T0, T" & CStr(TranslateIn) & " FROM Multiling WHERE HashCode =" & HashCode.ToString & ";"

			DrMsg = ConSys.ReaderRead(Sqls)
			found = 0
			While DrMsg.Read
				' Overwritten for each row read, so after a match it holds that row's Text_ID.
				Me.LastTextID = ClsFuncLib.GetInt(0, DrMsg)
				If ClsFuncLib.GetString(1, DrMsg) = GText Then
					txt = ClsFuncLib.GetString(2, DrMsg)
					found = 1
					' An empty translation returns the source text instead.
					If txt.Length <> 0 Then Exit While
					txt = GText
					Exit While
				End If
			End While
			ConSys.ReaderClos(DrMsg)

			If found = 0 Then
				' Eintrag nicht vorhanden, hinzufügen
				Sqls = "SELECT MAX(Text_ID) FROM Multiling;"
				' New ID is one above the current maximum, e.g. 41 gives 42.
				LastTextID = ConSys.ExecuteSCInt(Sqls) + 1

				txt = GText
				Sqls = "INSERT INTO Multiling(Text_ID, HashCode, T0) VALUES({#},{#},{$});"
				Sqls = ConSys.ImplantSQL(Sqls, LastTextID, HashCode, GText)
				ConSys.ExecuteNQ(Sqls)
			End If
		End If

		' Empty input returns an empty string without touching the database.
		Return txt

	End Function


	''' <summary>
	''' Returns the Text_ID whose T0 equals FindText exactly, or 0 when none matches.
	''' </summary>
	Public Function GetTextID(ByVal FindText As String) As Integer
		Dim HashCode As Integer
		Dim DrMsg As OleDb.OleDbDataReader
		Dim Sqls As String
		Dim found As Integer

		found = 0
		HashCode = FindText.GetHashCode
		Sqls = "SELECT T0, Text_ID FROM Multiling WHERE HashCode =" & HashCode.ToString & ";"

		DrMsg = ConSys.ReaderRead(Sqls)
		found = 0
		While DrMsg.Read
			If ClsFuncLib.GetString(0, DrMsg) = FindText Then
				found = ClsFuncLib.GetInt(1, DrMsg)
				Exit While
			End If
		End While
		ConSys.ReaderClos(DrMsg)

		Return found

	End Function

	''' <summary>
	''' With the default Sprache 0 both columns are T0; a null or empty translation falls back to
	''' T0, and Index &lt;= 0 returns "".
	''' </summary>
	Public Function GetText(ByVal Index As Integer, Optional ByVal Sprache As Integer = 0) As String
		Dim DrMsg As OleDb.OleDbDataReader
		Dim Sqls As String
		Dim fText As String
		Dim GText As String

		fText = ""
		If Index > 0 Then
			Sqls = "SELECT T0, T" & Sprache.ToString & " FROM Multiling WHERE Text_ID =" & Index.ToString & ";"

			DrMsg = ConSys.ReaderRead(Sqls)
			While (DrMsg.Read)
				DrMsg.GetString(0)
				GText = DrMsg.GetString(0)
				If DrMsg.IsDBNull(1) Then
					fText = ""
				Else
					fText = DrMsg.GetString(1)
				End If
				If fText = "" Then fText = GText
			End While
			ConSys.ReaderClos(DrMsg)
		End If
		Return fText

	End Function

	''' <summary>
	''' Recursive hit test in screen coordinates that returns the first visible child of ctl
	''' intersecting rc, in collection order, or Nothing.
	''' </summary>
	Private Function FindControll(ByVal ctl As Control, ByVal rc As Rectangle) As Control
		Dim rx As Rectangle
		Dim fnd As Control
		Dim i As Integer
		' Standardrückgabewert
		fnd = Nothing
		For i = 0 To ctl.Controls.Count - 1
			rx = ctl.Controls.Item(i).RectangleToScreen(ctl.Controls.Item(i).ClientRectangle())
			If rx.IntersectsWith(rc) Then
				If ctl.Controls.Item(i).Controls.Count > 0 Then
					Dim ctl1 As Control
					ctl1 = Me.FindControll(ctl.Controls.Item(i), rc)
					If ctl1 Is Nothing Then
						If ctl.Controls.Item(i).Visible Then
							fnd = ctl.Controls.Item(i)
							Exit For
						Else
							' Ausblenden, übergeordneten Control zurücknehmen
						End If
					Else
						If ctl1.Visible Then
							' When a visible nested hit exists, the container being searched is
							' returned rather than the nested control.
							fnd = ctl
							Exit For
						End If
					End If
				Else
					If ctl.Controls.Item(i).Visible Then
						' Namen nur wenn sichtbar abfangen !
						fnd = ctl.Controls.Item(i)
						Exit For
					End If
				End If
			End If
		Next

		Return fnd

	End Function


End Class
