Imports System.Windows.Forms
Imports System.Data
Imports HGUniTextBox
Imports ZenteLor

''' <summary>
''' Über diese Klasse werden Fenster übersetzt
''' </summary>
Friend Class clsMultiling

	''' <summary>Enthält die ID des Übersetzungstextes</summary>
	Dim TranslateIn As Integer

	''' <summary>Beinhaltet den Namen des Fensters welches übersetzt wird</summary>
	Dim mFormName As String
	''' <summary>Enthält die ID des Letzten übersetzten Fensters</summary>
	Dim LodedFormName As String
	''' <summary>Enthält die Sprache der zuletzt geladenen Fenstertabelle</summary>
	Dim LodedSprache As Integer
	''' <summary>Enthält die TextID des letzten gefundenen Textes</summary>
	Dim LastTextID As Integer
	''' <summary>Enthält alle Kontrollelemente des Formulars</summary>
	Dim dtForm As DataTable
	''' <summary>Verbindung zur Datenbank</summary>
	Dim mCon As clsConnection.clsConnection = PBSignaturStartModul.pp.ConSys

	''' <summary>
	''' TranslateIn starts as the system language and is replaced by the user's language
	''' whenever getSprache returns a non-zero number.
	''' </summary>
	Friend Sub New()
		MyBase.New()
		'Setzt die zu Übersetzende Sprache fest
		TranslateIn = PBSignaturStartModul.pp.SystemSpracheNummer
		'Sucht die Sprache des Users
		If Me.getSprache() <> 0 Or PBSignaturStartModul.pp.SystemSpracheNummer <> 0 Then
			If Me.getSprache() <> 0 Then
				TranslateIn = Me.getSprache()
			End If
		End If
	End Sub

	''' <summary>
	''' Übersetzt Menüs
	''' </summary>
	''' <param name="menu">Erhält das Menü welches übersetzt werden soll.</param>
	''' <param name="Formname">Erhält den Namen des Formulars, es wird als Pflichtparameter beim Aufruf angesehen.</param>
	''' <remarks>Der Text wird Übersetzt</remarks>
	Friend Sub TransMenue(ByVal menu As MainMenu, ByVal Formname As String)
		'Erzeugt die Grundsprache für Menüs
		If Me.getSprache() <> 0 Or PBSignaturStartModul.pp.SystemSpracheNummer <> 0 And Me.getSprache() <> 0 Then
			' The language is read again on every call, so a change to the user language after
			' construction still takes effect.
			Me.TranslateIn = Me.getSprache()
			Me.mFormName = Formname
			' mFormName must be set before the walk, because Elemente reloads its cached form
			' table only when this name or the language changes.
			Me.AllMenuControls(menu.MenuItems)
			'Prüfen ob das Menü Datatable gefüllt ist
			If Not dtForm Is Nothing Then
				dtForm.Dispose()
			End If
		End If
		'Ende Prozedure
	End Sub

	''' <summary>
	''' Über diese Prozedure werden Fensterelement in der Sprache translatiert.
	''' </summary>
	''' <param name="Fenster">Enthält das Formular</param>
	Friend Sub TrasWindow(ByVal Fenster As Form)
		' And binds tighter than Or, so this reduces to getSprache() <> 0. With language 0 the
		' form keeps its German captions.
		If Me.getSprache() <> 0 Or PBSignaturStartModul.pp.SystemSpracheNummer <> 0 And Me.getSprache() <> 0 Then
			Me.TranslateIn = Me.getSprache()
			Me.mFormName = Fenster.Name
			'if not NOMULT 
			If InStr(Fenster.Tag, "NOMULT") < 1 Then
				' A Tag containing NOMULT anywhere keeps the window title untranslated. The
				' child controls are still processed below.
				Fenster.Text = Me.TransText(Fenster.Text)
			End If
			Me.AllControls(Fenster.Controls)
			If Not dtForm Is Nothing Then dtForm.Dispose()
		End If
	End Sub

	''' <summary>
	''' Eine Textstring wird von Deutsch nach [PB].Sprache translatiert
	''' PB = PointerBean Klasse
	''' </summary>
	''' <param name="GermanText">Uebergibt einen Text, welcher schon übersetzt wurde.</param>
	''' <returns>Der übersetzte Text wird zurück gegeben als String.</returns>
	''' <remarks>
	''' Ist GermanText Leer, so wird eine Leere String zurück gegeben.
	''' Kann der Text nicht übersetzt werden, so wird der Inhalt der Variable GermanText
	''' zurück gegeben. 
	''' </remarks>
	Friend Function TransText(ByVal GermanText As String) As String
		Dim GText As String
		Dim ReturnTranslate As String

		'Deutsche Text die übersetzt werden sollten
		GText = GermanText
		ReturnTranslate = ""
		' Same condition as in TrasWindow. With language 0 the input is returned unchanged.
		' With any other language, an empty input gives an empty string.
		If Me.getSprache() <> 0 Or PBSignaturStartModul.pp.SystemSpracheNummer <> 0 And Me.getSprache() <> 0 Then
			Me.TranslateIn = Me.getSprache()
			ReturnTranslate = Me.TranslateText(GText)
		Else
			'Wenn keine Sprache vorhanden ist 
			ReturnTranslate = GText
		End If
		Return ReturnTranslate
		'Ende Funktion
	End Function
	''' <summary>
	''' Holt Text ID aus der Datenbank
	''' </summary>
	''' <param name="FindText">Übergibt einen String zum suchen</param>
	''' <returns>Gibt ein Integer zurück</returns>
	Friend Function GetTextID(ByVal FindText As String) As Integer
		'Suchen der Text_ID
		Dim ReturnIndex As Integer
		Dim HashCode As Integer
		Dim SqlString As String

		'Normaler Suchtext
		HashCode = FindText.GetHashCode()
		' The hash only narrows the candidates. Different texts can share a hash, so each
		' row's T0 is compared with the full text. Rows are found only if their stored
		' HashCode came from the same String.GetHashCode as this call.
		SqlString = "SELECT T0, Text_ID FROM Multiling WHERE HashCode =" & HashCode.ToString & ";"
		mCon.ReaderRead(SqlString)
		' 0 means no row holds exactly this text.
		ReturnIndex = 0
		While mCon.Read
			'Aktueller Hash
			If mCon.GetString(0) = FindText Then
				ReturnIndex = mCon.GetInt(1)
				Exit While
			End If
		End While
		mCon.ReaderClos()
		'Liefert zurück
		GetTextID = ReturnIndex
		'Ende
	End Function

	''' <summary>
	''' Holt Text aus Datenbank
	''' </summary>
	''' <param name="Index">Übergibt ein Integer, nach welchen gesucht wird</param>
	''' <param name="Sprache">Übergibt ein Integer (Optional), nach welchen gesucht wird</param>
	''' <returns>Gibt einen String zurück</returns>
	Friend Function GetText(ByVal Index As Integer, Optional ByVal Sprache As Integer = 0) As String
		'Holt Textwert des Index aus der Datenbank
		Dim GetTextWert As String
		Dim SqlString As String
		Dim DefaultText As String
		Dim ReturnString As String

		' Returns an empty string for Index <= 0 or when no row exists. Sprache selects column
		' T<n>, and an empty translation falls back to the German T0 text.
		ReturnString = ""
		'Bei Text_ID >0
		If Index > 0 Then
			'SQL String zusammen bauen
			SqlString = "SELECT T0, T" & Sprache.ToString & " FROM Multiling WHERE Text_ID =" & Index.ToString & ";"
			mCon.ReaderRead(SqlString)
			While mCon.Read
				mCon.GetString(0)
				DefaultText = mCon.GetString(0)
				'Holt den Text
				GetTextWert = mCon.GetString(1)
				If GetTextWert = "" Then
					GetTextWert = DefaultText
				End If
				'Num Übergeben
				ReturnString = GetTextWert
			End While
			mCon.ReaderClos()
		End If
		'Liefert zurück
		GetText = ReturnString
		'Ende
	End Function
	''' <summary>
	''' Ändert ein Text in der Datenbank
	''' </summary>
	''' <param name="cText">Übergibt ein String zum ändern</param>
	''' <param name="Text_ID">Übergibt ein Integer, welcher geändert wird</param>
	Friend Sub ChangeText(ByVal cText As String, ByVal Text_ID As Integer)
		'Ändert Text
		Dim HashCode As Integer
		Dim SqlString As String
		'Ändert Text 
		If cText.Length > 0 And Text_ID > 0 Then
			' The hash is recomputed from the new text so that hash lookups find the row under
			' its new wording. Empty text or Text_ID <= 0 changes nothing.
			HashCode = cText.GetHashCode()
			SqlString = "UPDATE Multiling SET T0={$}, HashCode={#} WHERE Text_ID = {#};"
			SqlString = mCon.ImplantSQL(SqlString, cText, HashCode, Text_ID)
			mCon.ExecuteNQ(SqlString)
		End If
		'Ende Prozedure
	End Sub

	''' <summary>
	''' Durchläuft alle Menüs und übersetzt die Items
	''' </summary>
	''' <param name="Ctrls">Uebergibt das Menü welches übersetzt werden soll.</param>
	''' <remarks>Durch Multilingual-Variable TranslateIn wird bestimmt, ob übersetzt werden kann.</remarks>
	Private Sub AllMenuControls(ByRef Ctrls As Menu.MenuItemCollection)
		Dim CT As MenuItem

		'Rekursive Funktion um alle Elemente abzufüllen 
		For Each CT In Ctrls
			'Übersetzt den Text des Menüs
			If CT.Text.Length > 0 And CT.Text <> "-" Then
				' The key joins the caption, "/M" and the item index, e.g. "Datei/M0".
				' Separators ("-") and empty items are skipped, but their sub-items are still
				' visited.
				CT.Text = Me.Elemente(CT.Text & "/M" & CT.Index.ToString, CT.Text)
			End If
			'Alle Elemente durchlaufen, die darin sind.
			Me.AllMenuControls(CT.MenuItems)
		Next
		'Ende Prozedure
	End Sub


	''' <summary>
	''' Durchläuft alle Controle, wenn der Text ungleich leer ist und kein NoMult im Tag Feld steht.
	''' Wird ein Text gefunden, so muß wenn kein Hashwert (Text_ID) != 0 ist, der Text übersetzt werden.
	''' Ist die NummerÜber verfügbare Sprache ungleich 0 soll, übersetzt werden
	''' </summary>
	''' <param name="Ctrls">Nimmt die Controlesammlung entgegen</param>
	Private Sub AllControls(ByRef Ctrls As Control.ControlCollection)
		Dim ctr As Control
		Dim Xtrans As Boolean
		Dim Bnr As Integer
		Dim d As ToolStripItem
		Dim ts As ToolStrip
		Dim tb As ToolBar
		Dim tbb As ToolBarButton
		Dim mi As MenuItem
		Dim s1 As String
		Dim s2 As String
		Dim s3 As String

		For Each ctr In Ctrls
			Xtrans = True
			' Input controls keep their text, since it holds user data rather than a caption.
			If TypeOf ctr Is TextBox Then
				Xtrans = False
			ElseIf TypeOf ctr Is ComboBox Then
				Xtrans = False
			ElseIf TypeOf ctr Is NumericUpDown Then
				Xtrans = False
			ElseIf TypeOf ctr Is cTextBoxNum Then
				Xtrans = False
			ElseIf TypeOf ctr Is cTextBoxDateTime Then
				Xtrans = False
			ElseIf TypeOf ctr Is cTextBox Then
				Xtrans = False
			ElseIf TypeOf ctr Is Raster Then
				Xtrans = False
			End If
			If Xtrans Then
				If InStr(ctr.Tag, "NOMULT") < 1 Then
					If ctr.Text.Length > 0 Then
						ctr.Text = Me.Elemente(ctr.Name, ctr.Text)
					End If
					If TypeOf ctr Is System.Windows.Forms.ToolStrip Then
						ts = CType(ctr, ToolStrip)
						For Bnr = 0 To ts.Items.Count - 1
							d = ts.Items(Bnr)
							If Not TypeOf d Is ToolStripTextBox Then

								s1 = ""
								s2 = ""

								If ctr.Name = "" Then
									' Unnamed toolstrips are keyed by the button's image
									' index, e.g. "NoName3/BSpeichern".
									s1 = "NoName" & d.ImageIndex.ToString
								Else
									s1 = ctr.Name
								End If
								If d.Text.Length > 0 Then
									s2 = d.Text
									d.Text = Me.Elemente(s1 & "/B" & s2, d.Text)
								Else
									s2 = d.Name
								End If
								If d.ToolTipText IsNot Nothing Then
									' The tooltip key reuses the button text, or the button's
									' name when it has no caption, e.g. "tsMain/TtsbSave".
									If d.ToolTipText.Length > 0 Then d.ToolTipText = Me.Elemente(s1 & "/T" & s2, d.ToolTipText)
								End If
							End If
						Next
					End If

					If TypeOf ctr Is ToolBar Then
						tb = CType(ctr, ToolBar)
						For Each tbb In tb.Buttons
							s1 = ""
							s2 = ""
							If ctr.Name = "" Then
								s1 = "NoName" & tbb.ImageIndex.ToString
							Else
								s1 = ctr.Name
							End If
							If tbb.Text.Length > 0 Then
								s2 = tbb.Text
								tbb.Text = Me.Elemente(s1 & "/B" & s2, tbb.Text)
							Else
								s2 = tbb.Name
							End If
							If tbb.ToolTipText.Length > 0 Then tbb.ToolTipText = Me.Elemente(s1 & "/T" & s2, tbb.ToolTipText)

							If tbb.DropDownMenu IsNot Nothing Then
								For Each mi In tbb.DropDownMenu.MenuItems
									If mi.Text.Length > 0 And mi.Text <> "-" Then
										s3 = ""
										If tbb.Tag Is Nothing Then
											s3 = ""
										Else
											s3 = tbb.Tag.ToString
										End If
										' This key uses ctr.Name even when it is empty, and
										' appends the item index and the button's Tag text.
										mi.Text = Me.Elemente(ctr.Name & "/Bc" & mi.Index.ToString & s3, mi.Text)
									End If
								Next
							End If
						Next

					End If

					If TypeOf ctr Is ListView Then
						'Durchläuft die Spalten
						For Each cn As ColumnHeader In DirectCast(ctr, ListView).Columns
							' Column keys have no slash, e.g. "lvListe" & "Ch2".
							If cn.Text.Length > 0 Then cn.Text = Me.Elemente(ctr.Name & "Ch" & cn.Index.ToString, cn.Text)
						Next
					End If
				End If
			End If

			' Children are always visited, even under skipped input controls or a NOMULT tag.
			Me.AllControls(ctr.Controls)
		Next
	End Sub

	''' <summary>
	''' Liefert die Sprache von User, wenn nicht vorhanden dann Systemsprache
	''' </summary>
	''' <returns>Gibt ein Integer zurück</returns>
	Private Function getSprache() As Integer
		Dim Antwort As Integer

		' The system language is used only when Usersprache is Nothing.
		If Not IsNothing(PBSignaturStartModul.pp.Usersprache) Then
			Antwort = PBSignaturStartModul.pp.Usersprache
		Else
			Antwort = PBSignaturStartModul.pp.SystemSpracheNummer
		End If
		Return Antwort
		'Ende
	End Function

	''' <summary>
	''' Gibt den übersetzten Text zurück
	''' </summary>
	''' <param name="ControlName">Erhält den Name des Controls für den Fall, dass der text nicht vorhanden ist, kann dieses als Hilfsname genutzt werden.</param>
	''' <param name="cText">Erhält den Text, der übersetzt werden soll.</param>
	''' <returns>Gibt den übersetzten Text zurück</returns>
	''' <remarks>Der ControlName wird bei der ersten Ausführung des Programms als Text benötigt</remarks>
	Private Function Elemente(ByVal ControlName As String, ByVal cText As String) As String
		Dim SqlString As String
		Dim DR() As DataRow
		Dim drAktuell As DataRow
		Dim ValueString As String

		ValueString = ""
		' One table per form and language is cached, so repeated calls for the same form cost a single
		' query. The RIGHT JOIN keeps elements without a text row, and these arrive with a
		' DBNull caption.
		If LodedFormName <> mFormName Or LodedSprache <> TranslateIn Then
			If Not dtForm Is Nothing Then
				dtForm.Clear()
			End If
			SqlString = "SELECT M.T" & TranslateIn & " , Me.ControlName FROM Multiling AS M RIGHT JOIN MultilingElemente AS Me " & "ON M.Text_ID = Me.TextID WHERE Me.FormName ={$};"
			SqlString = mCon.ImplantSQL(SqlString, mFormName)
			dtForm = mCon.TableRead("Form", SqlString, True)
			LodedFormName = mFormName
			LodedSprache = TranslateIn
		End If
		' Single quotes are doubled so that names containing them stay valid inside the Select
		' filter.
		DR = dtForm.Select("ControlName = '" & ControlName.Replace("'", "''") & "'")
		If DR.GetUpperBound(0) > -1 Then
			drAktuell = DR(0)
			If Not IsDBNull(drAktuell.Item(0)) Then
				ValueString = drAktuell.Item(0)
			Else
				ValueString = ""
			End If
			' An empty or missing translation falls back to the text currently shown.
			If ValueString.Length = 0 Then
				ValueString = cText
			End If
		Else
			'Den Text übersetzen 
			ValueString = TranslateText(cText)
			'SQL-String erstellen
			SqlString = "INSERT INTO MultilingElemente(FormName, ControlName, TextID) VALUES({$},{$},{#});"
			SqlString = mCon.ImplantSQL(SqlString, mFormName, ControlName, LastTextID)
			'SQL-Absatz ausführen
			mCon.ExecuteNQ(SqlString)
			dtForm.Rows.Add(ValueString, ControlName)
		End If
		Elemente = ValueString
	End Function


	''' <summary>
	''' Übersetzt einen Text in die Sprache welche im Feld GermanTex eingetragen ist.
	''' </summary>
	''' <param name="GText">Erhält einen Text welcher übersetzt werden soll.</param>
	''' <returns>Gibt den übersetzten Text zurück oder den Originaltext wenn nicht die Sprache nicht verfügbar ist.</returns>
	Private Function TranslateText(ByVal GText As String) As String
		'Variablen:
		'Find if Text exist(s)
		'Last Index in DB
		Dim FindTextOK, LastIndex As Integer
		'Hashcode off translating text
		Dim HashCode As Integer
		'SQL-String
		Dim SQLStr, SqlString As String
		Dim ReturnText As String

		'Default-Wert (wenn leer)
		ReturnText = ""
		'Bei Text > 0 ansonsten nicht übersetzen (Leerstring)
		If GText.Length > 0 Then
			FindTextOK = 0
			'Hash-Wert schaffen
			HashCode = GText.GetHashCode
			SQLStr = "SELECT Text_ID, T0, T" & TranslateIn & " FROM Multiling WHERE HashCode =" & HashCode.ToString & ";"
			mCon.ReaderRead(SQLStr)
			FindTextOK = 0
			While mCon.Read
				' LastTextID is taken from each row read, so after a match it holds the
				' matching row's ID.
				LastTextID = mCon.GetInt(0)
				'Aktueller Hash
				If mCon.GetString(1) = GText Then
					ReturnText = mCon.GetString(2)
					FindTextOK = 1
					'Wenn nicht leer dann ausgeben
					If ReturnText.Length Then Exit While
					ReturnText = GText
					Exit While
				End If
			End While
			mCon.ReaderClos()
			'Wenn nicht gefunden wurde
			If FindTextOK = 0 Then
				'Letzte TextID holen
				LastTextID = mCon.ExecuteSCInt("SELECT MAX(Text_ID) FROM Multiling;") + 1
				' New IDs are MAX(Text_ID) + 1. The new row holds only the German text, so
				' later lookups return German until a translation is entered.
				ReturnText = GText
				SqlString = mCon.ImplantSQL("INSERT INTO Multiling(Text_ID, HashCode, T0) VALUES({#},{#},{$});", LastTextID, HashCode, GText)
				mCon.ExecuteNQ(SqlString)
			End If
		End If
		Return ReturnText
	End Function
End Class 'clsMultiling
