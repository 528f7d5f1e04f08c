' Builds and shows a modal message dialog with a title, an intro line, a body text, up to four
' buttons, an icon and background colours, and reports which button was pressed. The text can come
' from the string overloads of Message or from the database by message number: GetMessage reads
' the Message row and looks up each text ID in Multiling, using the user's language column and
' falling back to T0. ZeigeMessage fills [1]..[4] from Variablele_1..4, sizes and centres the
' buttons, shows FrmMessage, stores ReturnButton and then clears most fields. Variables, colours
' and button options must therefore be set before each Message call, and LadeMsg followed by
' Message() loads a message and shows it in two steps.
Imports System
Imports System.Data.OleDb
Imports System.Drawing
Imports DalmeLin.ModStart

Public Class CMessage
	''' <summary>
	''' Translated once when the instance is created and used by the string overloads that take no
	''' button text of their own.
	''' </summary>
	Private mdefaultButtonText As String = Mu.TransText("Weiter mit beliebiger Taste")
	Private mdefaultMessageText As String = Mu.TransText("MELDUNG")
	''' <summary>
	''' Taken from FrmMessage.ReturnButton after the dialog closes, and kept until the next dialog
	''' is shown.
	''' </summary>
	Private mReturnButton As Integer
	Private mMsgNr As Integer = 0				'Message_ID
	Private mMsgText As String = ""				'MSG_TEXT 
	Private mMsgEinl As String = ""				'EINLEITUNG 
	Private mMsgTitel As String = ""			'TITEL 
	Private mMsgBtm1 As String = ""				 'Button1
	Private mMsgBtm2 As String = ""				 'Button2
	Private mMsgBtm3 As String = ""				 'Button3
	Private mMsgBtm4 As String = ""				 'Button4
	''' <summary>
	''' Index into FrmMessage.ImageList1, so it must lie within that list's image count.
	''' </summary>
	Private mMIcon As Integer
	''' <summary>
	''' 1-based position among the buttons actually shown that becomes the form's AcceptButton; 0
	''' means none. It is reset to 1 after every dialog.
	''' </summary>
	Private mMsgDefault As Integer
	''' <summary>
	''' Same position rule as mMsgDefault, but for the form's CancelButton.
	''' </summary>
	Private mMsgCancel As Integer
	Private mMsgSound As String = ""			'SOUND	
	Private mMsgColorStart As Color				'COLOR_1
	Private mMsgColorEnd As Color				'COLOR_2
	Private mMsgRichtung As Verlauf				'RICHTUNG
	''' <summary>
	''' Values for the placeholders [1]..[4], stored after Einschluss has run on them.
	''' </summary>
	Private mVar1 As String = ""				'Variablele_1
	Private mVar2 As String = ""				'Variablele_2
	Private mVar3 As String = ""				'Variablele_3
	Private mVar4 As String = ""				'Variablele_4

	''' <summary>
	''' Passed to FrmMessage.Verlauf. GetMessage casts the stored Richtung integer to it, and
	''' NurFarbe1 is the value restored after each dialog.
	''' </summary>
	Public Enum Verlauf
        NurFarbe1 = 0
		ObenNachUnten = 1
		UntenNachOben = 2
		LinsNachRechts = 3
		RechtsNachLinks = 4
	End Enum

	Property Color1() As Color
		Get
			Return mMsgColorStart
		End Get
		Set(ByVal value As Color)
			mMsgColorStart = value
		End Set
	End Property

	Property Color2() As Color
		Get
			Return mMsgColorEnd
		End Get
		Set(ByVal value As Color)
			mMsgColorEnd = value
		End Set
	End Property

	Property VerlaufRichtung() As Verlauf
		Get
			Return mMsgRichtung
		End Get
		Set(ByVal value As Verlauf)
			mMsgRichtung = value
		End Set
	End Property
	
'------------------------BUTTON------------------------------	
	Property CancelButton() As Integer
		Get
			Return mMsgCancel
		End Get
		Set(ByVal value As Integer)
			mMsgCancel = value
		End Set
	End Property
	
	Property DefaultButton() As Integer
		Get
			Return mMsgDefault
		End Get
		Set(ByVal value As Integer)
			mMsgDefault = value
		End Set
	End Property
'------------------------BUTTON------------------------------

	Property Icon() As Integer
		Get
			Return mMIcon
		End Get
		Set(ByVal value As Integer)
			mMIcon = value
		End Set
	End Property

	Property MessageNr() As Integer
		Get
			Return mMsgNr
		End Get
		Set(ByVal value As Integer)
			mMsgNr = value
		End Set
	End Property

	Property MessageText() As String
		Get
			Return mMsgText
		End Get
		Set(ByVal value As String)
			mMsgText = value
		End Set
	End Property

	Property Einleitung() As String
		Get
			Return mMsgEinl
		End Get
		Set(ByVal value As String)
			mMsgEinl = value
		End Set
	End Property

	Property Titel() As String
		Get
			Return mMsgTitel
		End Get
		Set(ByVal value As String)
			mMsgTitel = value
		End Set
	End Property

	Property Button1() As String
		Get
			Return mMsgBtm1
		End Get
		Set(ByVal value As String)
			mMsgBtm1 = value
		End Set
	End Property

	Property Button2() As String
		Get
			Return mMsgBtm2
		End Get
		Set(ByVal value As String)
			mMsgBtm2 = value
		End Set
	End Property

	Property Button3() As String
		Get
			Return mMsgBtm3
		End Get
		Set(ByVal value As String)
			mMsgBtm3 = value
		End Set
	End Property

	Property Button4() As String
		Get
			Return mMsgBtm4
		End Get
		Set(ByVal value As String)
			mMsgBtm4 = value
		End Set
	End Property

	Property Sound() As String
		Get
			Return mMsgSound
		End Get
		Set(ByVal value As String)
			mMsgSound = value
		End Set
	End Property

	''' <summary>
	''' The setter runs Einschluss, so a value starting with "~" is stored already translated.
	''' </summary>
	Property Variablele_1() As String
		Get
			Return mVar1
		End Get
		Set(ByVal value As String)
			mVar1 = Einschluss(value)
		End Set
	End Property

	Property Variablele_2() As String
		Get
			Return mVar2
		End Get
		Set(ByVal value As String)
			mVar2 = Einschluss(value)
		End Set
	End Property

	Property Variablele_3() As String
		Get
			Return mVar3
		End Get
		Set(ByVal value As String)
			mVar3 = Einschluss(value)
		End Set
	End Property

	Property Variablele_4() As String
		Get
			Return mVar4
		End Get
		Set(ByVal value As String)
			mVar4 = Einschluss(value)
		End Set
	End Property

	''' <summary>
	''' Holds the result of the most recent dialog only.
	''' </summary>
	ReadOnly Property ReturnButton() As Integer
		Get
			Return mReturnButton
		End Get
	End Property

	''' <summary>
	''' Returns 0 when Cnf is not set; GetMessage treats 0 as "use the standard column T0 only".
	''' </summary>
	Private Function getSprache() As Integer
		If Not IsNothing(Cnf) Then
			getSprache = Cnf.UserSprache
		Else
			getSprache = 0
		End If
		
	End Function

	''' <summary>
	''' Shows whatever the fields hold now, for example after LadeMsg or after the properties were
	''' set directly.
	''' </summary>
	Function Message() As Integer
		ZeigeMessage()
		Return mReturnButton
	End Function

	''' <summary>
	''' Returns 0 when the number is not positive or no Message row exists. On a miss the dialog is
	''' not shown, so the fields loaded by GetMessage stay set.
	''' </summary>
	Function Message(ByVal MessageNr As Integer) As Integer
		If MessageNr > 0 Then
			mMsgNr = MessageNr
			If GetMessage() Then
				ZeigeMessage()
				Return mReturnButton
			Else
				Return 0
			End If
		End If
		Return 0
	End Function

	''' <summary>
	''' The intro is a fixed untranslated text. Button2..4 keep their current values, and these are
	''' empty unless set since the last dialog.
	''' </summary>
	Function Message(ByVal MsgText As String) As Integer
		mMsgText = MsgText
		mMsgEinl = "Allgemeine Information"
		mMsgTitel = mdefaultMessageText
		mMsgBtm1 = mdefaultButtonText
		ZeigeMessage()
		Return mReturnButton
	End Function

	Function Message(ByVal MsgText As String, ByVal Einleitung As String) As Integer
		mMsgText = MsgText
		mMsgEinl = Einleitung
		mMsgTitel = mdefaultMessageText
		mMsgBtm1 = mdefaultButtonText
		ZeigeMessage()
		Return mReturnButton
	End Function

	Function Message(ByVal MsgText As String, ByVal Einleitung As String, ByVal Titel As String) As Integer
		mMsgText = MsgText
		mMsgEinl = Einleitung
		mMsgTitel = Titel
		mMsgBtm1 = mdefaultButtonText
		ZeigeMessage()
		Return mReturnButton
	End Function

	''' <summary>
	''' Button3 and Button4 are not touched, so any values set beforehand through the properties are
	''' still shown.
	''' </summary>
	Function Message(ByVal MsgText As String, ByVal Einleit As String, ByVal Titel As String, ByVal Btm1 As String, ByVal Btm2 As String) As Integer
		mMsgText = MsgText
		mMsgEinl = Einleit
		mMsgTitel = Titel
		mMsgBtm1 = Btm1
		mMsgBtm2 = Btm2
		ZeigeMessage()
		Return mReturnButton
	End Function

#Region "Lade Nachricht"

	''' <summary>
	''' Loads the message without showing it and returns whether the row was found, so the caller
	''' can adjust it and then call Message().
	''' </summary>
	Function LadeMsg(ByVal MessageNr As Integer) As Boolean
		mMsgNr = MessageNr
		Return GetMessage()
	End Function
#End Region

#Region "Zeige Nachricht"

	''' <summary>
	''' Shows the dialog from the current fields. Afterwards ReturnButton holds the result and the
	''' fields are reset for the next call.
	''' </summary>
	Private Sub ZeigeMessage()
		Dim frmMsg As New FrmMessage
		Dim Buttonanzahl As Integer
		Dim I As Integer
		Dim summe As Integer
		Dim Offset As Integer = 5

		' Layout is suspended so the size and position changes below are applied together when
		' ResumeLayout runs.
		frmMsg.SuspendLayout()

    '------------------------------------Variablele einsetzen------------------------------------
		mMsgText = mMsgText.Replace("[1]", mVar1)
		' Placeholders are replaced in order [1] to [4], so a value containing "[2]" is itself
		' replaced in the next step. For example, "Artikel [1] fehlt" with Variablele_1 "4711"
		' becomes "Artikel 4711 fehlt". Button labels get no substitution.
		mMsgEinl = mMsgEinl.Replace("[1]", mVar1)
		mMsgTitel = mMsgTitel.Replace("[1]", mVar1)

		mMsgText = mMsgText.Replace("[2]", mVar2)
		mMsgEinl = mMsgEinl.Replace("[2]", mVar2)
		mMsgTitel = mMsgTitel.Replace("[2]", mVar2)

		mMsgText = mMsgText.Replace("[3]", mVar3)
		mMsgEinl = mMsgEinl.Replace("[3]", mVar3)
		mMsgTitel = mMsgTitel.Replace("[3]", mVar3)

		mMsgText = mMsgText.Replace("[4]", mVar4)
		mMsgEinl = mMsgEinl.Replace("[4]", mVar4)
		mMsgTitel = mMsgTitel.Replace("[4]", mVar4)
	'------------------------------------------------------Variablele------------------------------------

    '------------------------------------------------------Fenster------------------------------------
		With frmMsg
			.Text = mMsgTitel
			.Einleitung.Text = mMsgEinl
			.Meldung.Text = mMsgText
			.Verlauf = mMsgRichtung
			.Color1 = mMsgColorStart
			.Color2 = mMsgColorEnd
			.PictureBox1.Image = .ImageList1.Images.Item(mMIcon)
		End With
	'------------------------------------------------------Fenster------------------------------------

    '------------------------------------------------------Button------------------------------------
		Dim myButtons() As String
		' Slot 0 stays unused so that array indices match button positions 1..4. Empty labels are
		' skipped and later labels move up: with Button1 "" and Button2 "Ja", "Ja" goes to Button1
		' at position 1.
		ReDim myButtons(0)
		If mMsgBtm1.Length > 0 Then
			Dim u As Integer = myButtons.GetUpperBound(0) + 1
			ReDim Preserve myButtons(u)
			' The "&" prefix makes the first character the keyboard mnemonic (Alt+letter).
			myButtons(u) = "&" & mMsgBtm1
		End If
		If mMsgBtm2.Length > 0 Then
			Dim u As Integer = myButtons.GetUpperBound(0) + 1
			ReDim Preserve myButtons(u)
			myButtons(u) = "&" & mMsgBtm2
		End If
		If mMsgBtm3.Length > 0 Then
			Dim u As Integer = myButtons.GetUpperBound(0) + 1
			ReDim Preserve myButtons(u)
			myButtons(u) = "&" & mMsgBtm3
		End If
		If mMsgBtm4.Length > 0 Then
			Dim u As Integer = myButtons.GetUpperBound(0) + 1
			ReDim Preserve myButtons(u)
			myButtons(u) = "&" & mMsgBtm4
		End If

  
	'------------------------------------------------Button auslesen und  anzeigen und optionen ------------------------------------
		Dim i2 As Integer
		' Upper bound equals the number of non-empty labels, from 0 to 4. With 0 the loops do
		' nothing and only the gaps are counted.
		Buttonanzahl = myButtons.GetUpperBound(0)
		' The font size in points is used as a rough width per character.
		I = CInt(frmMsg.Button1.Font.SizeInPoints)
		For i2 = 1 To Buttonanzahl
			Select Case i2
				Case 1
					With frmMsg.Button1
						.Text = myButtons(i2)
						' Width is size × (label length + 2), with the "&" counted. For an 8 pt
						' font and "&Weiter" (7 characters), the width is 8 × 9 = 72.
						.Width = I * (.Text.Length + 2)
						summe = summe + .Width
						.Visible = True
						.Tag = i2.ToString()
					End With

					' Compared with the shifted position, not with the original Button1..4
					' numbering.
					If mMsgDefault > 0 And mMsgDefault = i2 Then
						frmMsg.AcceptButton = frmMsg.Button1
						frmMsg.Button1.TabIndex = 0
					End If

					If mMsgCancel > 0 And mMsgCancel = i2 Then
						frmMsg.CancelButton = frmMsg.Button1
					End If
				Case 2
					With frmMsg.Button2
						.Text = myButtons(i2)
						.Width = I * (.Text.Length + 2)
						summe = summe + .Width
						.Visible = True
						.Tag = i2.ToString()
					End With

					If mMsgDefault > 0 And mMsgDefault = i2 Then
						frmMsg.AcceptButton = frmMsg.Button2
						frmMsg.Button2.TabIndex = 0
					End If

					If mMsgCancel > 0 And mMsgCancel = i2 Then
						frmMsg.CancelButton = frmMsg.Button2
					End If
				Case 3
					With frmMsg.Button3
						.Text = myButtons(i2)
						.Width = I * (.Text.Length + 2)
						summe = summe + .Width
						.Visible = True
						.Tag = i2.ToString()
					End With

					If mMsgDefault > 0 And mMsgDefault = i2 Then
						frmMsg.AcceptButton = frmMsg.Button3
						frmMsg.Button3.TabIndex = 0
					End If

					If mMsgCancel > 0 And mMsgCancel = i2 Then
						frmMsg.CancelButton = frmMsg.Button3
					End If
				Case 4
					With frmMsg.Button4
						.Text = myButtons(i2)
						.Width = I * (.Text.Length + 2)
						summe = summe + .Width
						.Visible = True
						.Tag = i2.ToString()
					End With

					If mMsgDefault > 0 And mMsgDefault = i2 Then
						frmMsg.AcceptButton = frmMsg.Button4
						frmMsg.Button4.TabIndex = 0
					End If

					If mMsgCancel > 0 And mMsgCancel = i2 Then
						frmMsg.CancelButton = frmMsg.Button4
					End If
			End Select
		Next

		' Adds one Offset gap before, between and after the buttons. Two buttons 72 and 48 wide
		' give 120 + 3 × 5 = 135.
		summe = summe + ((Buttonanzahl + 1) * Offset)

		With frmMsg
			' The form is only widened to fit the buttons, never narrowed.
			If summe > .ClientSize.Width Then
				Dim f As New Size(summe, frmMsg.ClientSize.Height)
				.ClientSize = f
			End If

			' Left margin that centres the row, using integer division. A client width of 300 with
			' summe 135 gives (300 − 135) \ 2 = 82.
			Dim ancor As Integer = (.ClientSize.Width - summe) \ 2

			For i2 = 1 To Buttonanzahl
				Select Case i2
					Case 1
						' Only the first button gets the leading Offset. ancor then moves past it
						' and the gap after it, so later buttons sit directly at ancor. Continuing
						' the example: Button1.Left = 87, ancor = 82 + 5 + 72 + 5 = 164,
						' Button2.Left = 164.
						.Button1.Left = ancor + Offset
						ancor = ancor + Offset + .Button1.Width + Offset
					Case 2
						.Button2.Left = ancor
						ancor = ancor + .Button2.Width + Offset
					Case 3
						.Button3.Left = ancor
						ancor = ancor + .Button3.Width + Offset
					Case 4
						' The last possible button, so ancor is not advanced.
						.Button4.Left = ancor
				End Select
			Next

		End With

		frmMsg.ResumeLayout()
    '---------------------------------------------ANZEIGEN-------------------------------------------
		frmMsg.ShowDialog()
	'---------------------------------------------------ANZEIGEN---------------------------------------------

		mReturnButton = frmMsg.ReturnButton
		' ReturnButton was read from the form before it is closed and disposed.
		frmMsg.Close()
		
		'Variablen freigeben
		mMsgNr = 0
		' Fields are cleared so the next call starts from defaults. Color1 and Color2 are not
		' reset and carry over to the next dialog.
		mMsgText = ""
		mMsgEinl = ""
		mMsgTitel = ""
		mMIcon = 0
		mMsgBtm1 = ""
		mMsgBtm2 = ""
		mMsgBtm3 = ""
		mMsgBtm4 = ""
		mMsgDefault = 1
		mMsgCancel = 0
		mMsgSound = ""
		mMsgRichtung = Verlauf.NurFarbe1
		mVar1 = ""
		mVar2 = ""
		mVar3 = ""
		mVar4 = ""
		If Not frmMsg Is Nothing Then
			frmMsg.Dispose()
		End If
	End Sub
#End Region

	''' <summary>
	''' A leading "~" is stripped and the rest is passed through Mu.TransText; any other value,
	''' including "", is returned unchanged. For example, "~Kunde" yields Mu.TransText("Kunde").
	''' </summary>
	Private Function Einschluss(ByVal EText As String) As String
		Dim RT As String = EText
		If EText.Length > 0 Then
			If (EText.Substring(0, 1) = "~") Then
				RT = EText.Substring(1)
				RT = Mu.TransText(RT)
			End If
		End If
		Return RT
	End Function

	''' <summary>
	''' Loads the Message row for mMsgNr and resolves its text IDs. Returns True if at least one row
	''' was read, and if several match, the last one wins. The text fields are overwritten even when
	''' no row is found.
	''' </summary>
	Private Function GetMessage() As Boolean
		Dim sql As String
		Dim rdr As OleDbDataReader
		Dim f As Boolean = False
		Dim MsgNText As Integer = 0
		Dim MsgOText As Integer = 0
		Dim MsgEText As Integer = 0
		Dim MsgButton1 As Integer = 0
		Dim MsgButton2 As Integer = 0
		Dim MsgButton3 As Integer = 0
		Dim MsgButton4 As Integer = 0

		' Column order fixes the reader indices used below, so both must change together.
		sql = "SELECT MTextID, ETextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, " _
			  & "DefaultButton, CancelButton, Icon, Sound, ColorStart, ColorEnd, Richtung " _
			  & "FROM  Message WHERE Message_ID = " & mMsgNr.ToString & ";"
		rdr = ConSys.ReaderRead(sql)
		Do While rdr.Read
			f = True
			' Column 1 (ETextID) feeds the intro and column 2 (TTextID) feeds the title.
			MsgNText = GetInt(0, rdr)
			MsgEText = GetInt(1, rdr)
			MsgOText = GetInt(2, rdr)
			MsgButton1 = GetInt(3, rdr)
			MsgButton2 = GetInt(4, rdr)
			MsgButton3 = GetInt(5, rdr)
			MsgButton4 = GetInt(6, rdr)
            mMsgDefault = GetInt(7, rdr)
			mMsgCancel = GetInt(8, rdr)
			mMIcon = GetInt(9, rdr)
			mMsgSound = GetString(10, rdr)
			' Colours are stored as packed ARGB integers.
			mMsgColorStart = Color.FromArgb(GetInt(11, rdr))
			mMsgColorEnd = Color.FromArgb(GetInt(12, rdr))
			mMsgRichtung = CType(GetInt(13, rdr), Verlauf)
		Loop

		ConSys.ReaderClos(rdr)

		If getSprache() <> 0 Then 'muss sprache
			' Language number n selects column Tn, for example T2. The query returns T0 as index 0
			' and Tn as index 1.
			Dim lng_sprache As String = "T" & getSprache()
			Dim MultiRead As String = "SELECT T0, " & lng_sprache & " FROM Multiling WHERE Text_ID = "
      ' TextNr 0 ist Standard-Text ; lng_sprache enthält die sprache des Sachbearbeiters
			Dim Sql2 As String
			If MsgNText > 0 Then
				Sql2 = MultiRead & CStr(MsgNText) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgText = GetString(1, rdr)
					' An empty text in the language column falls back to the standard text T0.
					If mMsgText.Length = 0 Then
					  mMsgText = GetString(0, rdr) ' wenn kein Text in Spracheigenem Text, nimm standard-Text!
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				' In this branch a missing body text ID gives a fixed notice, while the T0 branch
				' below gives an empty string.
				mMsgText = "Kein Meldetext gefunden"
			End If

			If MsgOText > 0 Then
				Sql2 = MultiRead & CStr(MsgOText) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgTitel = GetString(1, rdr)
					If mMsgTitel.Length = 0 Then
					  mMsgTitel = GetString(0, rdr)
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				mMsgTitel = ""
			End If

			If MsgEText > 0 Then
				Sql2 = MultiRead & CStr(MsgEText) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgEinl = GetString(1, rdr)
					If mMsgEinl.Length = 0 Then
					  mMsgEinl = GetString(0, rdr)
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				mMsgEinl = ""
			End If

			If MsgButton1 > 0 Then
				Sql2 = MultiRead & CStr(MsgButton1) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgBtm1 = GetString(1, rdr)
					If mMsgBtm1.Length = 0 Then
					  mMsgBtm1 = GetString(0, rdr)
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				mMsgBtm1 = ""
			End If

			If MsgButton2 > 0 Then
				Sql2 = MultiRead & CStr(MsgButton2) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgBtm2 = GetString(1, rdr)
					If mMsgBtm2.Length = 0 Then
					  mMsgBtm2 = GetString(0, rdr)
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				mMsgBtm2 = ""
			End If

			If MsgButton3 > 0 Then
				Sql2 = MultiRead & CStr(MsgButton3) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgBtm3 = GetString(1, rdr)
					If mMsgBtm3.Length = 0 Then
					  mMsgBtm3 = GetString(0, rdr)
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				mMsgBtm3 = ""
			End If

			If MsgButton4 > 0 Then
				Sql2 = MultiRead & CStr(MsgButton4) & ";"
				rdr = ConSys.ReaderRead(Sql2)
				Do While rdr.Read
					mMsgBtm4 = GetString(1, rdr)
					If mMsgBtm4.Length = 0 Then
					  mMsgBtm4 = GetString(0, rdr)
					End If
				Loop
				ConSys.ReaderClos(rdr)
			Else
				mMsgBtm4 = ""
			End If

		Else
			' Without a user language only T0 is read, as a single scalar per text ID.
			Dim Sql2 As String = "SELECT T0 FROM Multiling WHERE Text_ID = "
			With ConSys
				If MsgNText > 0 Then
					mMsgText = .ExecuteSCString(Sql2 & CStr(MsgNText) & ";")
				Else
					mMsgText = ""
				End If

				If MsgOText > 0 Then
					mMsgTitel = .ExecuteSCString(Sql2 & CStr(MsgOText) & ";")
				Else
					mMsgTitel = ""
				End If

				If MsgEText > 0 Then
					mMsgEinl = .ExecuteSCString(Sql2 & CStr(MsgEText) & ";")
				Else
					mMsgEinl = ""
				End If

				If MsgButton1 > 0 Then
					mMsgBtm1 = .ExecuteSCString(Sql2 & CStr(MsgButton1) & ";")
				Else
					mMsgBtm1 = ""
				End If

				If MsgButton2 > 0 Then
					mMsgBtm2 = .ExecuteSCString(Sql2 & CStr(MsgButton2) & ";")
				Else
					mMsgBtm2 = ""
				End If

				If MsgButton3 > 0 Then
					mMsgBtm3 = .ExecuteSCString(Sql2 & CStr(MsgButton3) & ";")
				Else
					mMsgBtm3 = ""
				End If

				If MsgButton4 > 0 Then
					mMsgBtm4 = .ExecuteSCString(Sql2 & CStr(MsgButton4) & ";")
				Else
					mMsgBtm4 = ""
				End If
			End With
		End If

		' The loaded text fields are kept even when False is returned.
		Return f
	End Function
	
End Class
