' Builds and handles the context toolbox of the room plan form. ZeigToolbox first removes any
' earlier toolbox and places a new one at the screen position of PicEreignis. It then sets the
' prompt text and, based on the kind of selection and the user's module and task rights, adds
' buttons through ErstelleButtons. Every button carries a string tag and is wired to mybtm_Click,
' which dispatches on that tag to reservation, check-in/out, cancellation, room-state and group
' actions, then reloads data when an action reports a change. Between building and clicking, state
' is held in form fields: the marked frames in MRahmen, the marked guest, room and category,
' MarkierteResNr and AllChin.
Imports System.Drawing.Drawing2D
Imports clsString = PBUtilitys.clsString

Partial Public Class FrmBLP
	Inherits Form

	''' <summary>
	''' Set to True by the "wartezimmer" action just before the data is reloaded and the grid is
	''' redrawn.
	''' </summary>
	Private cfgWartezimmer As Boolean



	''' <summary>
	''' Reset to 0 by the "alldelete" action, which clears the waiting rooms.
	''' </summary>
	Private FirstRoomInRaster As Integer
	''' <summary>
	''' Guest whose marking opened the toolbox. A frame with any other GastID switches to the
	''' multi-guest menu, and the single-guest actions only run when this is above 0.
	''' </summary>
	Private mAktuellMarkierteGastID As Integer

	''' <summary>
	''' A numeric value below 1 limits the room menu to the "alldelete" button.
	''' </summary>
	Private MarkiertesZimmer As String
	''' <summary>
	''' Passed to GetNewWaitRoom by the "wartezimmer" action.
	''' </summary>
	Private MarkierteKategorie As String
	''' <summary>
	''' Set while the toolbox is built. It decides whether "gruppenaktion" opens the check-in group
	''' dialog (True) or the reservation group dialog (False).
	''' </summary>
	Private AllChin As Boolean
	''' <summary>
	''' Last guest looked up. ZeigToolbox, AlleGleicheResNr and SammelResNr all overwrite it.
	''' </summary>
	Private FoundGuestRow As ClsGäste
	''' <summary>
	''' Recreated after a successful feature assignment, before the data is reloaded.
	''' </summary>
	Private mRoomsMerkmale As clsRoomsMerkmale

	''' <summary>
	''' Guest IDs read by the bulk actions right after SammelGastIDS is called. The "uebertragen"
	''' action acts only when it holds exactly two entries (upper bound 1).
	''' </summary>
	Private Gids() As Integer

	''' <summary>
	''' Re-entrancy flag for mybtm_Click. It is set at the start of an action and cleared at the
	''' end, so a second click during a running action is ignored.
	''' </summary>
	Private ji As Boolean


	''' <summary>
	''' Rebuilds the toolbox for the given kind of selection. Buttons are appended left to right
	''' through the shared lastpos counter, so the order of the ErstelleButtons calls is the order
	''' on screen.
	''' </summary>
	Private Sub ZeigToolbox(ByVal art As ToolBoxArten)
		Dim row As MarkierungsMerker
		Dim strLeftCorner As Point = New Point(0, 0)
		Dim strLeftCorneronScreen As Point
		Dim sngfontSize As Integer
		Dim lastpos As Integer = 0



		' The old toolbox must be gone before a new one is assigned to toolBox. FrmBackLeiste
		' stays disabled while the toolbox is shown.
		KillToolBox()
		FrmBackLeiste.Enabled = False
		toolBox = New CfrmBLPToolBox
		toolBox.SuspendLayout()
		toolBox.Owner = Me
		gbl_ToolbarSperre = True 'Muss gesetzt sein sonst geht Resistart nch dem weiteren Start an!

		Dim bl_strart_bewegen As Boolean = False
		toolBox.StartPosition = FormStartPosition.Manual

		'Position der Toolbox basieren auf den Rechtsklick Ereignis
		strLeftCorneronScreen = PicEreignis.PointToScreen(strLeftCorner)


		' The toolbox covers the top-left corner of PicEreignis: its height is that of PicEreignis
		' and its width that of PicZimTag.
		With toolBox
			.Top = strLeftCorneronScreen.Y
			.Left = strLeftCorneronScreen.X
			.Height = PicEreignis.Height
			.Width = PicZimTag.Width
			.ForeColor = lay.ForeColorTool

			sngfontSize = .Font.SizeInPoints

		End With

		' Cleared here. Only the single-guest branch below writes a hint into it.
		lblInfo.Text = ""


		With lblToolbox
			.Top = lblInfo.Height
			.Height = PicEreignis.Height
			.Left = 1
			.BackColor = lay.BackColor2Tool
			.ForeColor = lay.ForeColorTool
			.Width = picZimmer.Width - 2

			If art = ToolBoxArten.Gastmarkierung Then

				' intcount starts at 1 and grows for each frame whose GastID equals the previous
				' frame's. Frames of guests 5,5,5 give 3, which equals Count, so the single-guest
				' text is used. Guests 5,5,7 give 2, which is less than 3, so MelTxt(42) is shown.
				' Only neighbouring frames are compared: 5,7,5 gives 1.
				Dim intcount As Integer
				Dim intID As Integer

				intcount = 1
				intID = 0
				If MRahmen.Count > 1 Then

					For Each row In MRahmen

						If intID = row.GastID Then
							intcount = intcount + 1
						Else
							intID = row.GastID
						End If

					Next

				End If

				If MRahmen.Count > 1 And MRahmen.Count > intcount Then

					.Text = MelTxt(42)

					lblInfo.Text = ""
				Else
					.Text = MelTxt(2)

					lblInfo.Text = ">> " & MelTxt(5) & " <<"
					' Only this case makes the end of ZeigToolbox call Flash.
					bl_strart_bewegen = True
				End If
			ElseIf art = ToolBoxArten.Bewegen Then
				.Text = MelTxt(3)
			ElseIf art = ToolBoxArten.RubberBoxen Then
				.Text = MelTxt(4)
			ElseIf art = ToolBoxArten.InfoFenster Then
				.Text = MelTxt(5)
				bl_strart_bewegen = False
			ElseIf art = ToolBoxArten.Zimmer Then
				.Text = Mu.TransText("Was wollen Sie mit dem Zimmer") & " " & MarkiertesZimmer & " " & Mu.TransText("machen? -->")
			End If

		End With

		' bl_zimmerzuordnen becomes True if any frame has a numeric room below 1. bl_OeffnenGast
		' becomes True if any frame belongs to a guest other than mAktuellMarkierteGastID, which
		' selects the multi-guest menu.
		If art = ToolBoxArten.Gastmarkierung Then
			Dim bl_zimmerzuordnen As Boolean = False
			Dim bl_OeffnenGast As Boolean = False
			Dim objRahmen As MarkierungsMerker

			For Each objRahmen In MRahmen
				If IsNumeric(objRahmen.Zimmer) AndAlso CInt(objRahmen.Zimmer) < 1 Then
					bl_zimmerzuordnen = True
				End If
				If objRahmen.GastID <> mAktuellMarkierteGastID Then
					bl_OeffnenGast = True
				End If
			Next

			' After the loop objRahmen holds the last frame. In this branch every frame carries
			' mAktuellMarkierteGastID, so that is the guest looked up here. No buttons except
			' cancel appear if the lookup fails.
			If bl_OeffnenGast = False Then
				If objRahmen.GastID > 0 Then
					FoundGuestRow = DQ.GetGast(objRahmen.GastID)
					If DQ.GastGefunden = True Then

						ErstelleButtons(MelTxt(7), "info", lastpos, MelTxt(46)) 'Gast öffnen
						If Lz.ModulRechte("Reservierung") Then
							ErstelleButtons(MelTxt(8), "res", lastpos, MelTxt(47)) 'Reservierung
						End If
						If Lz.ModulRechte("Leistungen") Then
							ErstelleButtons(MelTxt(9), "konto", lastpos, MelTxt(48)) 'Konto und Leistungen
						End If
						If Lz.ModulRechte("Reservierung") AndAlso Lz.AufgabenRechte("Reservierung", "Storno") Then
							ErstelleButtons(MelTxt(10), "storno", lastpos, MelTxt(49)) 'Storno
						End If

						' Check-in/out actions and their cancellations are offered only when no
						' marked frame has a room below 1.
						If bl_zimmerzuordnen = False Then
							If FoundGuestRow.Eingecheckt = False AndAlso Lz.ModulRechte("CheckIn") Then
								ErstelleButtons(MelTxt(11), "chin", lastpos, MelTxt(50))
							End If

							If FoundGuestRow.Eingecheckt = True And FoundGuestRow.Abgereist = False Then
								If Lz.ModulRechte("CheckOut") Then
									ErstelleButtons(MelTxt(12), "chout", lastpos, MelTxt(51))
								End If
							End If
							' Undoing a check-in is offered only on the arrival day equal to
							' Cnf.Arbeitsdatum. Undoing a check-out is offered likewise only on
							' the departure day.
							If FoundGuestRow.Anreise = Cnf.Arbeitsdatum AndAlso FoundGuestRow.Eingecheckt = True AndAlso Lz.ModulRechte("CheckIn") Then
								ErstelleButtons(MelTxt(11) & vbCrLf & MelTxt(10), "chinstorno", lastpos, MelTxt(52))
							End If
							If FoundGuestRow.Abreise = Cnf.Arbeitsdatum AndAlso FoundGuestRow.Abgereist = True AndAlso Lz.ModulRechte("CheckOut") Then
								ErstelleButtons(MelTxt(12) & vbCrLf & MelTxt(10), "choutstorno", lastpos, MelTxt(53))
							End If

							Dim resnr As String
							resnr = FoundGuestRow.ReservierungsNr
							' Several reservations under one number take precedence over several
							' check-ins. AllChin later decides which group dialog opens, and
							' MarkierteResNr is what the click handler reads.
							If DQ.AnzReservierungenZurNummer(resnr) > 1 Then
								ErstelleButtons(MelTxt(30), "gruppenaktion", lastpos, "Änderungen die sich auf alle Gäste der Reservierung auswirken.")
								MarkierteResNr = resnr
								AllChin = False
							ElseIf DQ.AnzCHINZurNummer(resnr) > 1 Then
								ErstelleButtons(MelTxt(30), "gruppenaktion", lastpos, "Änderungen die sich auf alle Gäste der Reservierung auswirken.")
								MarkierteResNr = resnr
								AllChin = True
							End If
						End If
					End If
				End If
			Else
				' Bulk actions for several guests. All of them act on the IDs that SammelGastIDS
				' collects when the button is clicked.
				If Not bl_zimmerzuordnen Then
					If Lz.ModulRechte("CheckIn") Then
						ErstelleButtons(MelTxt(13), "allchin", lastpos, MelTxt(54))
					End If

					If Lz.ModulRechte("CheckOut") Then
						ErstelleButtons(MelTxt(14), "allchout", lastpos, MelTxt(55))
					End If

					ErstelleButtons(MelTxt(15), "allstorno", lastpos, MelTxt(56))
					' AlleGleicheResNr also sets or clears MarkierteResNr, which "gruppenchin"
					' depends on.
					Dim blResEqu As Boolean = AlleGleicheResNr()
					If blResEqu Then
						ErstelleButtons(MelTxt(44), "gruppenchin", lastpos, MelTxt(57))
					End If

					If Not blResEqu Then
						If Lz.AufgabenRechte("Reservierung", "Zusammen") Then
							ErstelleButtons(MelTxt(40), "zusammen", lastpos, MelTxt(58))
						End If
					End If

					' Transferring accounts needs exactly two frames, and the handler checks again
					' for exactly two guest IDs.
					If MRahmen.Count = 2 Then
						ErstelleButtons(MelTxt(41), "uebertragen", lastpos, MelTxt(59))
					End If
				Else
					' With a room below 1 in the selection, only an explanatory text is shown. The
					' cancel button is added further down.
					lblToolbox.Text = MelTxt(16)
				End If

			End If
		ElseIf art = ToolBoxArten.Bewegen Then

			ErstelleButtons(MelTxt(17), "go", lastpos, MelTxt(70))
			If Lz.AufgabenRechte("Reservierung", "Trennen") Then
				ErstelleButtons(MelTxt(45), "trennen", lastpos, MelTxt(6))
			End If
			ErstelleButtons(MelTxt(71), "splitten", lastpos, MelTxt(72))

		ElseIf art = ToolBoxArten.RubberBoxen Then
			If Lz.ModulRechte("Reservierung") Then
				' A single frame opens the full reservation dialog. Several frames offer the quick
				' reservation, started with 0 or 1 as its first argument.
				If MRahmen.Count = 1 Then
					ErstelleButtons(MelTxt(18), "reserv", lastpos, MelTxt(60))
				Else
					ErstelleButtons(MelTxt(19), "bestellerohne", lastpos, MelTxt(61))
					ErstelleButtons(MelTxt(20), "bestellermit", lastpos, MelTxt(62))
				End If
			End If

		ElseIf art = ToolBoxArten.Zimmer Then

			Dim bl_zimmerzuordnen As Boolean = False

			' Same room-below-1 test as for guest frames, here applied to the marked room itself.
			If IsNumeric(MarkiertesZimmer) AndAlso CInt(MarkiertesZimmer) < 1 Then
				bl_zimmerzuordnen = True
			End If

			If Not bl_zimmerzuordnen Then
				ErstelleButtons(MelTxt(31), "sauber", lastpos, MelTxt(63))
				ErstelleButtons(MelTxt(32), "schmutzig", lastpos, MelTxt(64))
				ErstelleButtons(MelTxt(33), "allesauber", lastpos, MelTxt(65))
				ErstelleButtons(MelTxt(34), "wartezimmer", lastpos, MelTxt(66))
				ErstelleButtons(MelTxt(35), "merkmale", lastpos, MelTxt(67))
			Else
				ErstelleButtons(MelTxt(39), "alldelete", lastpos, MelTxt(68))
			End If

		End If

		' The cancel button is added for every kind that sorts before ToolBoxArten.Abbruch in the
		' enum.
		If art < ToolBoxArten.Abbruch Then
			ErstelleButtons(MelTxt(36), "abbruch", lastpos, MelTxt(69))
		End If

		lblToolbox.Visible = True
		' The toolbox is shown and ToolboxAktiv is recorded before layout resumes. Focus returns
		' to PicZimTag so the grid keeps receiving input.
		toolBox.ZeigToolBox()
		ToolboxAktiv = art

		toolBox.ResumeLayout()


		picZimmer.Cursor = Cursors.Default

		If bl_strart_bewegen Then
			Flash()
		End If
		PicZimTag.Focus()


	End Sub

	''' <summary>
	''' Adds one flat button at LastPos and advances LastPos by the button width plus 1. From 0, a
	''' button 60 wide moves LastPos to 61. The tag is the key that mybtm_Click dispatches on.
	''' </summary>
	Private Sub ErstelleButtons(ByVal ButtonText As String, ByVal ButtonTag As String, ByRef LastPos As Integer, Optional ByVal ToolTip As String = "")
		Dim btn As New Button

		With btn
			.BackColor = Color.Transparent
			.Text = ButtonText
			.Tag = ButtonTag

			.Top = 1

			.Left = LastPos
			.FlatStyle = FlatStyle.Flat

			Dim ssf As clSchriftGroesse



			ssf = New clSchriftGroesse(ButtonText, btn.Font)
			Dim bt_width As Integer
			' Long texts whose middle third contains a space are made a third narrower. The
			' Substring arguments stay in range because twice Length\3 never exceeds Length. For
			' example, a measured width of 150 gives 150 - 50 = 100, and the button becomes 110
			' wide after the padding.
			If ssf.Width > 100 AndAlso ButtonText.Substring(ButtonText.Length \ 3, ButtonText.Length \ 3).IndexOf(" ") > -1 Then
				bt_width = ssf.Width - ssf.Width \ 3
			Else
				bt_width = ssf.Width
			End If
			.Width = bt_width + 10
			' Height follows the toolbox so that all buttons line up in one row.
			.Height = toolBox.Height - 4

			LastPos = LastPos + .Width + 1

			AddHandler .Click, AddressOf mybtm_Click
			If ToolTip.Length > 0 Then
				toolBox.ToolTip1.SetToolTip(btn, ToolTip)
			End If
			ssf = Nothing


		End With



		toolBox.Controls.Add(btn)

	End Sub

	''' <summary>
	''' Dispatches a toolbox button by its tag. It does nothing while RW or RH is not positive or an
	''' earlier click is still running.
	''' </summary>
	Private Sub mybtm_Click(ByVal sender As Object, ByVal e As EventArgs)
		If RW <= 0 Or RH <= 0 OrElse ji Then
			Exit Sub
		End If


		Dim bl_refresh As Boolean
		Dim str_ctest As String

		ji = True


		' FunktionStop stays True for the whole action and is reset at the end, and blinking is
		' stopped first.
		FunktionStop = True
		BlinkStop()

		str_ctest = ""
		Dim mybtn As Button

		mybtn = sender

		bl_refresh = False

		If mybtn.Tag.ToString = "abbruch" Then
			KillToolBox()
			KillMarkierungen()

		ElseIf mybtn.Tag.ToString = "splitten" Then
			' "splitten" and "trennen" derive the same room and date range and differ only in the
			' business call. MRahmen(0) must exist.
			Dim smerker As MarkierungsMerker
			Dim strPoint As Point
			Dim strZimmer As String
			Dim DatumVon, DatumBis As Date
			Dim lngGastid As Integer
			Dim strResnr As String
			Dim datResVon, datResBis As Date
			smerker = MRahmen(0)

			strPoint = GetRasterInScreen(smerker.Rahmen.Location.X, smerker.Rahmen.Location.Y)

			strZimmer = GetZimmerZumRaster(strPoint.Y)
			DatumVon = GetDatumZurZelle(strPoint.X)
			' The end date is the start cell plus the frame width in whole RW steps, minus one
			' day. A frame 120 wide with RW 30 covers 4 cells, so DatumBis is DatumVon + 3 days.
			DatumBis = DateAdd(DateInterval.Day, (smerker.Rahmen.Width \ RW) - 1, DatumVon)

			lngGastid = smerker.GastID
			strResnr = smerker.Zimmer

			datResVon = smerker.Von
			datResBis = smerker.Bis

			' The frame is clipped to the visible grid, so the real reservation limits are used
			' instead. If the grid starts at day 0 with 14 days shown and the reservation ends on
			' day 20, DatumBis becomes day 19.
			If datResVon < mStartDatum Then
				DatumVon = datResVon
			End If

			If datResBis > DateAdd(DateInterval.Day, mAnzTageImRaster, mStartDatum) Then
				DatumBis = DateAdd(DateInterval.Day, -1, datResBis)
			End If

			KillToolBox()
			KillMarkierungen()
			bl_refresh = Blog.Reservierung.Splitten(lngGastid, strResnr, strZimmer, DatumVon, DatumBis)

		ElseIf mybtn.Tag.ToString = "trennen" Then
			Dim smerker As MarkierungsMerker
			Dim strPoint As Point
			Dim strZimmer As String
			Dim DatumVon, DatumBis As Date
			Dim lngGastid As Integer
			Dim strResnr As String
			Dim datResVon, datResBis As Date
			smerker = MRahmen(0)

			strPoint = GetRasterInScreen(smerker.Rahmen.Location.X, smerker.Rahmen.Location.Y)

			strZimmer = GetZimmerZumRaster(strPoint.Y)
			DatumVon = GetDatumZurZelle(strPoint.X)
			DatumBis = DateAdd(DateInterval.Day, (smerker.Rahmen.Width \ RW) - 1, DatumVon)

			lngGastid = smerker.GastID
			strResnr = smerker.Zimmer

			datResVon = smerker.Von
			datResBis = smerker.Bis

			If datResVon < mStartDatum Then
				DatumVon = datResVon
			End If

			If datResBis > DateAdd(DateInterval.Day, mAnzTageImRaster, mStartDatum) Then
				DatumBis = DateAdd(DateInterval.Day, -1, datResBis)
			End If

			KillToolBox()
			KillMarkierungen()
			bl_refresh = Blog.Reservierung.Trennen(lngGastid, strResnr, strZimmer, DatumVon, DatumBis)

		ElseIf mybtn.Tag.ToString = "go" Then

			' RahmenAuswerten is evaluated before the toolbox and markings are removed, and its
			' result decides the reload.
			bl_refresh = RahmenAuswerten()
			KillToolBox()

			KillMarkierungen()

		ElseIf mybtn.Tag.ToString = "info" Then

			' Unlike most actions, this keeps the toolbox and the markings.
			GastinfoFensterOpen(mAktuellMarkierteGastID)

		ElseIf mybtn.Tag.ToString = "bestellerohne" Then

			Dim frmBlitz As New FrmReservierungBlitz
			Dim vfree As String

			' A non-empty return value counts as a change and triggers the reload.
			vfree = frmBlitz.StarteBlitzreservierung(0, MRahmen)

			If Fl.IsLeerStr(vfree) = False Then
				bl_refresh = True
			End If

			frmBlitz.Close()
			frmBlitz.Dispose()
			KillToolBox()

			KillMarkierungen()

		ElseIf mybtn.Tag.ToString = "bestellermit" Then

			Dim frmBlitz As New FrmReservierungBlitz

			Dim vfree As String

			vfree = frmBlitz.StarteBlitzreservierung(1, MRahmen)

			If Fl.IsLeerStr(vfree) = False Then
				bl_refresh = True
			End If

			frmBlitz.Close()
			frmBlitz.Dispose()
			KillToolBox()

			KillMarkierungen()

		ElseIf mybtn.Tag.ToString = "reserv" Then

			Dim frmRes As FrmReservKomplex
			Dim objRahmen As MarkierungsMerker
			Cursor.Current = Cursors.WaitCursor
			objRahmen = MRahmen(0)

			frmRes = New FrmReservKomplex
			frmRes.StarteReservierung(objRahmen.Von, objRahmen.Bis, objRahmen.Zimmer)

			Cursor.Current = Cursors.Default
			KillToolBox()
			KillMarkierungen()

		ElseIf mybtn.Tag.ToString = "konto" Then
			If mAktuellMarkierteGastID > 0 Then
				Dim intGastID As Integer

				Dim frmBuch As FrmBuchen

				Cursor.Current = Cursors.WaitCursor


				' The guest ID is copied before the toolbox and markings are removed. The same
				' order is used in the other single-guest branches below.
				intGastID = mAktuellMarkierteGastID
				KillToolBox()
				KillMarkierungen()

				frmBuch = New FrmBuchen
				frmBuch.StarteBuchen(intGastID, False)
				Cursor.Current = Cursors.Default

			End If
		ElseIf mybtn.Tag.ToString = "res" Then
			If mAktuellMarkierteGastID > 0 Then
				Dim intGastID As Integer

				Dim frmRes As FrmReservKomplex

				Cursor.Current = Cursors.WaitCursor


				intGastID = mAktuellMarkierteGastID
				KillToolBox()
				KillMarkierungen()

				frmRes = New FrmReservKomplex
				frmRes.StarteReservierung(intGastID)
				Cursor.Current = Cursors.Default
			End If
		ElseIf mybtn.Tag.ToString = "allchin" Then
			SammelGastIDS()
			KillToolBox()


			KillMarkierungen()

			' Every collected guest is checked in, whatever the result of each call.
			For i As Integer = 0 To Gids.GetUpperBound(0)
				Blog.Reservierung.CheckIn(Gids(i), False)
			Next
			bl_refresh = True
		ElseIf mybtn.Tag.ToString = "allchout" Then
			SammelGastIDS()
			KillToolBox()


			KillMarkierungen()
			Dim intret As Integer
			For i As Integer = 0 To Gids.GetUpperBound(0)
				intret = Blog.Reservierung.CheckOut(Gids(i), False)
				' The bulk check-out stops at the first guest whose CheckOut returns -1. The
				' guests after it are not processed, but the data is still reloaded.
				If intret = -1 Then
					Exit For
				End If
			Next
			bl_refresh = True
		ElseIf mybtn.Tag.ToString = "chinstorno" Then

			If mAktuellMarkierteGastID > 0 Then
				Dim intGastID As Integer

				intGastID = mAktuellMarkierteGastID
				KillToolBox()


				KillMarkierungen()

				Blog.Reservierung.CheckInStorno(intGastID, True)

			End If
		ElseIf mybtn.Tag.ToString = "choutstorno" Then

			If mAktuellMarkierteGastID > 0 Then
				Dim intGastID As Integer

				intGastID = mAktuellMarkierteGastID
				KillToolBox()


				KillMarkierungen()

				Blog.Reservierung.CheckoutStorno(intGastID, True)

			End If

		ElseIf mybtn.Tag.ToString = "chin" Then

			If mAktuellMarkierteGastID > 0 Then
				Dim intGastID As Integer

				intGastID = mAktuellMarkierteGastID
				KillToolBox()


				KillMarkierungen()
				Blog.Reservierung.CheckIn(intGastID, True)
			End If
		ElseIf mybtn.Tag.ToString = "chout" Then

			If mAktuellMarkierteGastID > 0 Then
				Dim intGastID As Integer
				Dim intret As Integer
				intGastID = mAktuellMarkierteGastID
				KillToolBox()


				KillMarkierungen()

				intret = Blog.Reservierung.CheckOut(intGastID, True)
			End If

		ElseIf mybtn.Tag.ToString = "alldelete" Then
			FirstRoomInRaster = 0
			Blog.Zimmer.ClearWaitRoom()

			KillToolBox()


			KillMarkierungen()
			bl_refresh = True
		ElseIf mybtn.Tag.ToString = "uebertragen" Then

			SammelGastIDS()
			KillToolBox()

			KillMarkierungen()
			' Acts only if exactly two guest IDs were collected.
			If Gids.GetUpperBound(0) = 1 Then
				Dim frmUeb As FrmKontenUebertragen
				frmUeb = New FrmKontenUebertragen
				If frmUeb.StarteKontenUebertragen(Gids) Then
					bl_refresh = True
				End If
				frmUeb.Close()
			End If

		ElseIf mybtn.Tag.ToString = "zusammen" Then
			Dim resnrs As ArrayList

			resnrs = SammelResNr()
			SammelGastIDS()
			KillToolBox()


			KillMarkierungen()


			' Shows message 148 when fewer than two distinct reservation numbers are marked.
			If resnrs.Count <= 1 Then
				Mel.Message(148)
			End If

		ElseIf mybtn.Tag.ToString = "allstorno" Then
			SammelGastIDS()
			KillToolBox()


			KillMarkierungen()

			For i As Integer = 0 To Gids.GetUpperBound(0)
				Storno(Gids(i))
			Next
		ElseIf mybtn.Tag.ToString = "storno" Then
			Dim intGastID As Integer


			intGastID = mAktuellMarkierteGastID


			KillToolBox()
			KillMarkierungen()
			If Storno(intGastID) Then
			End If

		ElseIf mybtn.Tag.ToString = "sauber" Then
			' The room-state actions remove only the toolbox. The markings stay until the reload.
			Blog.Zimmer.ZimmerZustand(MarkiertesZimmer, RoomCondition.Sauber)
			KillToolBox()
			bl_refresh = True
		ElseIf mybtn.Tag.ToString = "allesauber" Then
			Blog.Zimmer.ZimmerZustand(MarkiertesZimmer, RoomCondition.AlleSauber)
			KillToolBox()
			bl_refresh = True
		ElseIf mybtn.Tag.ToString = "schmutzig" Then
			Blog.Zimmer.ZimmerZustand(MarkiertesZimmer, RoomCondition.Schmutzig)
			KillToolBox()
			bl_refresh = True
		ElseIf mybtn.Tag.ToString = "wartezimmer" Then
			Blog.Zimmer.GetNewWaitRoom(MarkierteKategorie)
			KillToolBox()

			' Reloads and redraws directly instead of going through bl_refresh and DatenGeaendert.
			cfgWartezimmer = True
			Me.SuspendLayout()
			LadeAlleDaten()
			ZeichneRasterUndDatum()
			Me.ResumeLayout()

		ElseIf mybtn.Tag.ToString = "merkmale" Then
			Dim bl_ret As Boolean
			KillToolBox()

			Dim frmMerkmal As CFrmBPMerkmale
			frmMerkmal = New CFrmBPMerkmale
			bl_ret = frmMerkmal.StarteZuordnung(MarkiertesZimmer)
			frmMerkmal.Close()
			frmMerkmal.Dispose()
			' Data is reloaded only when the assignment dialog reports True.
			If bl_ret Then
				mRoomsMerkmale = New clsRoomsMerkmale
				Me.SuspendLayout()
				LadeAlleDaten()
				ZeichneRasterUndDatum()
				Me.ResumeLayout()
			End If

		ElseIf mybtn.Tag.ToString = "gruppenchin" Then
			Dim str_ResNr As String
			str_ResNr = MarkierteResNr

			' MarkierteResNr is set only while the toolbox is built. An empty value means no group
			' action applies.
			If str_ResNr.Length > 0 Then
				KillToolBox()
				KillMarkierungen()
				Blog.Reservierung.CheckIn(str_ResNr, False)
				bl_refresh = True
			End If
		ElseIf mybtn.Tag.ToString = "gruppenaktion" Then
			Dim str_ResNr As String

			str_ResNr = MarkierteResNr

			If str_ResNr.Length > 0 Then
				KillToolBox()
				KillMarkierungen()
				' A return value above 0 means a change. 2 opens the reservation for the number,
				' and in the check-in variant 3 opens account booking for the marked guest.
				If AllChin Then

					Dim frmgchin As FrmGruppenAktionChin
					Dim lngRet As Integer
					frmgchin = New FrmGruppenAktionChin

					lngRet = frmgchin.StarteGruppenAktionChin(str_ResNr)
					If lngRet > 0 Then
						bl_refresh = True
					End If
					If lngRet = 2 Then
						Dim frmRes As FrmReservKomplex
						Cursor.Current = Cursors.WaitCursor

						frmRes = New FrmReservKomplex
						frmRes.StarteReservierung(str_ResNr)
						Cursor.Current = Cursors.Default
					End If
					If lngRet = 3 Then
						Dim intGastID As Integer

						Dim frmBuch As FrmBuchen

						Cursor.Current = Cursors.WaitCursor


						intGastID = mAktuellMarkierteGastID
						frmBuch = New FrmBuchen
						frmBuch.StarteBuchen(intGastID, False)
						Cursor.Current = Cursors.Default

					End If
				Else
					Dim frmgrAktion As FrmGruppenAktion
					Dim lngRet As Integer

					frmgrAktion = New FrmGruppenAktion

					lngRet = frmgrAktion.StarteGruppenAktion(str_ResNr)

					If lngRet > 0 Then
						bl_refresh = True
					End If
					If lngRet = 2 Then
						Dim frmRes As FrmReservKomplex
						Cursor.Current = Cursors.WaitCursor

						frmRes = New FrmReservKomplex
						frmRes.StarteReservierung(str_ResNr)
						Cursor.Current = Cursors.Default
					End If
				End If
			End If

		End If

		FunktionStop = False

		' DatenGeaendert runs only when an action reported a change. Me.Refresh and the reset of
		' ji run after every action.
		If bl_refresh Then
			DatenGeaendert()
		End If

		Me.Refresh()
		ji = False

	End Sub

	''' <summary>
	''' Counts how often the reservation number changes between consecutive distinct guests. Returns
	''' True only for exactly one number, and then stores it in MarkierteResNr. An empty selection or
	''' unknown guests give False. Numbers A,B,A count 3, so the result is False. FoundGuestRow is
	''' overwritten.
	''' </summary>
	Private Function AlleGleicheResNr() As Boolean

		Dim lngGastid As Integer
		Dim lngGastidAlt As Integer

		Dim objrahmen As MarkierungsMerker
		Dim str_resnr As String
		Dim str_resnr_alt As String

		str_resnr = ""
		str_resnr_alt = ""


		Dim IntChin As Integer
		IntChin = 0


		For Each objrahmen In MRahmen

			lngGastid = objrahmen.GastID

			' Consecutive frames of the same guest are skipped, so each run of frames causes one
			' lookup.
			If lngGastidAlt <> lngGastid Then

				lngGastidAlt = lngGastid
				FoundGuestRow = DQ.GetGast(lngGastid)

				If DQ.GastGefunden Then

					str_resnr = FoundGuestRow.ReservierungsNr
					If str_resnr <> str_resnr_alt Then
						IntChin = IntChin + 1
						str_resnr_alt = str_resnr
					End If
				End If
			End If

		Next objrahmen

		If IntChin <> 1 Then
			MarkierteResNr = ""
			Return False

		Else

			MarkierteResNr = str_resnr_alt
			Return True
		End If

	End Function

	''' <summary>
	''' Returns the distinct reservation numbers of the marked guests in frame order. Every frame is
	''' looked up, and unknown guests are skipped. An empty number bypasses the duplicate check, so
	''' it is added once per frame that carries it.
	''' </summary>
	Private Function SammelResNr() As ArrayList

		Dim blRes As Boolean

		Dim col_resnr As New ArrayList
		Dim objrahmen As MarkierungsMerker
		Dim lngGastid As Integer
		Dim str_resnr As String
		str_resnr = ""


		For Each objrahmen In MRahmen

			lngGastid = objrahmen.GastID
			FoundGuestRow = DQ.GetGast(lngGastid)
			If DQ.GastGefunden Then
				blRes = True

				str_resnr = FoundGuestRow.ReservierungsNr
				If str_resnr <> "" Then
					For Each resnr As String In col_resnr
						If resnr = str_resnr Then
							blRes = False
							Exit For
						End If
					Next
				End If
			Else
				blRes = False
			End If
			If blRes Then
				col_resnr.Add(str_resnr)

			End If

		Next

		Return col_resnr

	End Function

End Class
