''' <summary>
''' Shows a modal message dialog with a title, an introduction line, a body text, an icon, a
''' gradient background and up to four buttons, and returns which button closed it. The content
''' comes either from the text overloads of Message or from a database row loaded by GetMessage,
''' which turns text IDs into the user's language and falls back to T0. ZeigeMessage replaces the
''' [1] to [4] placeholders with the Variablele values, centres the non-empty buttons and shows
''' clsFrmMessage. It then stores the dialog's ReturnButton and clears most fields, so each setting
''' applies to one display. The two colours are not cleared and carry over to later messages.
''' </summary>
Friend Class CMessage
	''' <summary>
	''' Direction handed to the form's Verlauf property; it comes from VerlaufRichtung or from the
	''' Richtung column and goes back to NurFarbe1 after each display.
	''' </summary>
	Friend Enum Verlauf
		NurFarbe1
		ObenNachUnten
		UntenNachOben
		LinsNachRechts
		RechtsNachLinks
	End Enum
	''' <summary>
	''' Both defaults are translated through Mu.TransText once, when the instance is created, and
	''' the text-only Message overloads reuse them.
	''' </summary>
	Private mdefaultButtonText As String = Mu.TransText("Weiter mit beliebiger Taste")
	Private mdefaultMessageText As String = Mu.TransText("MELDUNG")
	''' <summary>
	''' Copied from the dialog after ShowDialog; it survives the reset that follows and is read
	''' through ReturnButton.
	''' </summary>
	Private mReturnButton As Integer

	Private mMsgNr As Integer = 0				'Nummer aus der ResiGoSignatur
	Private mMsgText As String = ""				'Text in der Zeile Text
	Private mMsgEinl As String = ""				'Text in der Zeile Einleitung
	Private mMsgTitel As String = ""			'Text in der Zeile Überschrift
	Private mMsgBtm1 As String = ""				'Text des Buttons 1
	Private mMsgBtm2 As String = ""				'Text des Buttons 2
	Private mMsgBtm3 As String = ""				'Text des Buttons 3
	Private mMsgBtm4 As String = ""				'Text des Buttons 4
	''' <summary>
	''' This is the 1-based position among the visible buttons, not the number of the Button field;
	''' 0 means no accept button.
	''' </summary>
	Private mMsgDefault As Integer				'Button des Acceptbuttons
	''' <summary>
	''' Same counting as the default button; 0 leaves the form without a cancel button.
	''' </summary>
	Private mMsgCancel As Integer				'Button des Cancelbuttons
	Private mMsgSound As String = ""			'soundfile
    ''' <summary>
    ''' Used as the index into the form's ImageList1, so it must be a valid image index; it is reset
    ''' to 0 after each display.
    ''' </summary>
    Private mMIcon As Integer                   'Piktogramm

    'Variablen um von der AE Wert an Meldung übergeben zu können
    Private mVar1 As String = ""
    Private mVar2 As String = ""
    Private mVar3 As String = ""
    Private mVar4 As String = ""

    'Farben des Farbverlaufs
    Private mMsgColorStart As Color = SystemColors.GradientActiveCaption
	''' <summary>
	''' Unlike the other fields, the two colours are not reset after a display; GetMessage
	''' overwrites them only when the stored value is not -2830136.
	''' </summary>
	Private mMsgColorEnd As Color = SystemColors.GradientInactiveCaption
	Private mMsgRichtung As Verlauf = Verlauf.NurFarbe1

	Friend Property Color1() As Color
		Get
			Return Me.mMsgColorStart
		End Get
		Set(ByVal value As Color)
			Me.mMsgColorStart = value
		End Set
	End Property

	Friend Property Color2() As Color
		Get
			Return Me.mMsgColorEnd
		End Get
		Set(ByVal value As Color)
			Me.mMsgColorEnd = value
		End Set
	End Property

	Friend Property VerlaufRichtung() As Verlauf
		Get
			Return Me.mMsgRichtung
		End Get
		Set(ByVal value As Verlauf)
			Me.mMsgRichtung = value
		End Set
	End Property

	Friend Property CancelButton() As Integer
		Get
			Return Me.mMsgCancel
		End Get
		Set(ByVal value As Integer)
			Me.mMsgCancel = value
		End Set
	End Property

	Friend Property DefaultButton() As Integer
		Get
			Return Me.mMsgDefault
		End Get
		Set(ByVal value As Integer)
			Me.mMsgDefault = value
		End Set
	End Property

	Friend Property Icon() As Integer
		Get
			Return Me.mMIcon
		End Get
		Set(ByVal value As Integer)
			Me.mMIcon = value
		End Set
	End Property


	Friend Property MessageNr() As Integer
		Get
            Return Me.mMsgNr
        End Get
		Set(ByVal value As Integer)
			Me.mMsgNr = value
		End Set
	End Property

	Friend Property MessageText() As String
		Get
            Return Me.mMsgText
        End Get
		Set(ByVal value As String)
			Me.mMsgText = value
		End Set
	End Property

	Friend Property Einleitung() As String
		Get
			Return Me.mMsgEinl
		End Get
		Set(ByVal value As String)
			Me.mMsgEinl = value
		End Set
	End Property

	Friend Property Titel() As String
		Get
			Return Me.mMsgTitel
		End Get
		Set(ByVal value As String)
			Me.mMsgTitel = value
		End Set
	End Property

	Friend Property Button1() As String
		Get
			Return Me.mMsgBtm1
		End Get
		Set(ByVal value As String)
			Me.mMsgBtm1 = value
		End Set
	End Property

	Friend Property Button2() As String
		Get
			Return Me.mMsgBtm2
		End Get
		Set(ByVal value As String)
			Me.mMsgBtm2 = value
		End Set
	End Property

	Friend Property Button3() As String
		Get
			Return Me.mMsgBtm3
		End Get
		Set(ByVal value As String)
			Me.mMsgBtm3 = value
		End Set
	End Property

	Friend Property Button4() As String
		Get
			Return Me.mMsgBtm4
		End Get
		Set(ByVal value As String)
			Me.mMsgBtm4 = value
		End Set
	End Property

    ''' <summary>
    ''' Soundfile
    ''' </summary>
	Friend Property Sound() As String
		Get
            Return Me.mMsgSound
        End Get
		Set(ByVal value As String)
			Me.mMsgSound = value
		End Set
	End Property

	''' <summary>
	''' The setter passes the value through Einschluss, so a leading '~' marks text to translate; at
	''' display time the stored value replaces [1] in the title, introduction and text.
	''' </summary>
	Friend Property Variablele_1() As String
		Get
			Return Me.mVar1
		End Get
		Set(ByVal value As String)
			Me.mVar1 = Einschluss(value)
		End Set
	End Property

	Friend Property Variablele_2() As String
		Get
			Return Me.mVar2
		End Get
		Set(ByVal value As String)
			Me.mVar2 = Einschluss(value)
		End Set
	End Property

	Friend Property Variablele_3() As String
		Get
			Return Me.mVar3
		End Get
		Set(ByVal value As String)
			Me.mVar3 = Einschluss(value)
		End Set
	End Property

	Friend Property Variablele_4() As String
		Get
			Return Me.mVar4
		End Get
		Set(ByVal value As String)
			Me.mVar4 = Einschluss(value)
		End Set
	End Property

	Friend ReadOnly Property ReturnButton() As Integer
		Get
			Return Me.mReturnButton
		End Get
	End Property

	''' <summary>
	''' Returns 0 while pp is Nothing, which makes GetMessage read only the T0 column.
	''' </summary>
	Private Function getSprache() As Integer
		If IsNothing(pp) = False Then
			getSprache = pp.Usersprache
		Else
			getSprache = 0
		End If
	End Function

	''' <summary>
	''' Shows whatever the fields hold now; this is the call to use after LadeMsg or after setting
	''' the properties directly.
	''' </summary>
	Friend Function Message() As Integer
		Me.ZeigeMessage()
		Message = Me.mReturnButton
	End Function

	''' <summary>
	''' Returns 0 without showing anything when the number is 0 or negative or when no Message row
	''' matches; otherwise returns the dialog's ReturnButton. On a failed load mMsgNr keeps the new
	''' number.
	''' </summary>
	Friend Function Message(ByVal MessageNr As Integer) As Integer
		If MessageNr > 0 Then
			Me.mMsgNr = MessageNr
			If Me.GetMessage() = True Then
				Me.ZeigeMessage()
				Message = Me.mReturnButton
			Else
				Message = 0
			End If
        Else
            Message = 0
		End If
	End Function

	''' <summary>
	''' Sets a fixed introduction and puts the default text on button 1; buttons 2 to 4 keep their
	''' values, which are empty once a previous display has cleared them.
	''' </summary>
	Friend Function Message(ByVal MsgText As String) As Integer
		Me.mMsgText = MsgText
		Me.mMsgEinl = "Allgemeine Information"
		Me.mMsgTitel = Me.mdefaultMessageText
		Me.mMsgBtm1 = Me.mdefaultButtonText
		Me.ZeigeMessage()
		Message = Me.mReturnButton
	End Function

	Friend Function Message(ByVal MsgText As String, ByVal Einleitung As String) As Integer
		Me.mMsgText = MsgText
		Me.mMsgEinl = Einleitung
		Me.mMsgTitel = Me.mdefaultMessageText
		Me.mMsgBtm1 = Me.mdefaultButtonText
		Me.ZeigeMessage()
		Message = Me.mReturnButton
	End Function


	Friend Function Message(ByVal MsgText As String, ByVal Einleitung As String, ByVal Titel As String) As Integer
		Me.mMsgText = MsgText
		Me.mMsgEinl = Einleitung
		Me.mMsgTitel = Titel
		Me.mMsgBtm1 = Me.mdefaultButtonText
		Me.ZeigeMessage()
		Message = Me.mReturnButton
	End Function

	''' <summary>
	''' Empty button texts are dropped at display time, so an empty Btm1 with a non-empty Btm2 puts
	''' the Btm2 text on the first form button.
	''' </summary>
	Friend Function Message(ByVal MsgText As String, ByVal Einleit As String, ByVal Titel As String, ByVal Btm1 As String, ByVal Btm2 As String) As Integer
		Me.mMsgText = MsgText
		Me.mMsgEinl = Einleit
		Me.mMsgTitel = Titel
		Me.mMsgBtm1 = Btm1
		Me.mMsgBtm2 = Btm2
		Me.ZeigeMessage()
		Message = Me.mReturnButton
	End Function

	''' <summary>
	''' Loads the row into the fields without showing it, so the caller can set Variablele values or
	''' colours before calling Message(); returns False when no row matches.
	''' </summary>
	Friend Function LadeMsg(ByVal MessageNr As Integer) As Boolean
		Me.mMsgNr = MessageNr
		LadeMsg = Me.GetMessage
	End Function

	''' <summary>
	''' Every Message overload ends here: it builds and shows the dialog from the current fields and
	''' then resets them.
	''' </summary>
	Private Sub ZeigeMessage()
		Dim vFrmMsg As New clsFrmMessage
		Dim i, j, k, boxW, posi, posx, staAbst As Integer
		Dim str() As String
		Dim fontLen As Integer

		' Layout stays suspended while texts, sizes and positions change, and is resumed just
		' before ShowDialog.
		vFrmMsg.SuspendLayout()

		staAbst = 5

		' The replacement runs in order 1 to 4 over the whole string, so a [3] inside the value of
		' Variablele_1 is also replaced; button texts are not searched.
		Me.mMsgText = Me.mMsgText.Replace("[1]", Me.mVar1)
		Me.mMsgEinl = Me.mMsgEinl.Replace("[1]", Me.mVar1)
		Me.mMsgTitel = Me.mMsgTitel.Replace("[1]", Me.mVar1)

		Me.mMsgText = Me.mMsgText.Replace("[2]", Me.mVar2)
		Me.mMsgEinl = Me.mMsgEinl.Replace("[2]", Me.mVar2)
		Me.mMsgTitel = Me.mMsgTitel.Replace("[2]", Me.mVar2)

		Me.mMsgText = Me.mMsgText.Replace("[3]", Me.mVar3)
		Me.mMsgEinl = Me.mMsgEinl.Replace("[3]", Me.mVar3)
		Me.mMsgTitel = Me.mMsgTitel.Replace("[3]", Me.mVar3)

		Me.mMsgText = Me.mMsgText.Replace("[4]", Me.mVar4)
		Me.mMsgEinl = Me.mMsgEinl.Replace("[4]", Me.mVar4)
		Me.mMsgTitel = Me.mMsgTitel.Replace("[4]", Me.mVar4)

		With vFrmMsg
			.Raster1.ButtonText = Me.mMsgTitel
			.Einleitung.Text = Me.mMsgEinl
			.Meldung.Text = Me.mMsgText
			.Verlauf = Me.mMsgRichtung
			.Color1 = Me.mMsgColorStart
			.Color2 = Me.mMsgColorEnd
            .PictureBox1.Image = .ImageList1.Images(Me.mMIcon)
		End With

        ' Index 0 stays empty, so visible button texts start at index 1 and the array index equals
        ' the button position.
        ReDim str(0)

 		' Each non-empty text is appended and gaps are closed; with only Btm1 and Btm3 set, str
 		' holds '', Btm1, Btm3, and the Btm3 text goes on Button2.
 		If Not Me.mMsgBtm1.Length = 0 Then
			k = str.GetUpperBound(0) + 1
			ReDim Preserve str(k)
			str(k) = Me.mMsgBtm1
		End If

		If Not Me.mMsgBtm2.Length = 0 Then
			k = str.GetUpperBound(0) + 1
			ReDim Preserve str(k)
			str(k) = Me.mMsgBtm2
		End If

		If Not Me.mMsgBtm3.Length = 0 Then
			k = str.GetUpperBound(0) + 1
			ReDim Preserve str(k)
			str(k) = Me.mMsgBtm3
		End If

		If Not Me.mMsgBtm4.Length = 0 Then
			k = str.GetUpperBound(0) + 1
			ReDim Preserve str(k)
			str(k) = Me.mMsgBtm4
		End If

		' ### Buttons sichtbar machen die benötigt werden !!!!!
		i = str.GetUpperBound(0)

		' Width is estimated as the font size rounded to an integer times (text length + 2); at
		' size 8.25, fontLen is 8 and 'Weiter' gets 8 * 8 = 64.
		fontLen = CInt(vFrmMsg.Button1.Font.Size)

		' i is the number of visible buttons; when all button texts are empty it is 0 and no
		' button is made visible here.
		For j = 1 To i
			Select Case j
				Case 1
					With vFrmMsg.Button1
						.Text = str(j)
						.Width = fontLen * (.Text.Length + 2)
						boxW += .Width
						.Visible = True
						.Tag = j.ToString
					End With
					' Default and cancel are compared with the position j, so they count visible
					' buttons; the default button also gets tab index 0.
					If Me.mMsgDefault > 0 And Me.mMsgDefault = j Then
						vFrmMsg.AcceptButton = vFrmMsg.Button1
						vFrmMsg.Button1.TabIndex = 0
					End If
					If Me.mMsgCancel > 0 And Me.mMsgCancel = j Then
						vFrmMsg.CancelButton = vFrmMsg.Button1
					End If
				Case 2
					With vFrmMsg.Button2
						.Text = str(j)
						.Width = fontLen * (.Text.Length + 2)
						boxW += .Width
						.Visible = True
						.Tag = j.ToString
					End With
					If Me.mMsgDefault > 0 And Me.mMsgDefault = j Then
						vFrmMsg.AcceptButton = vFrmMsg.Button2
						vFrmMsg.Button2.TabIndex = 0
					End If
					If Me.mMsgCancel > 0 And Me.mMsgCancel = j Then
						vFrmMsg.CancelButton = vFrmMsg.Button2
					End If
				Case 3
					With vFrmMsg.Button3
						.Text = str(j)
						.Width = fontLen * (.Text.Length + 2)
						boxW += .Width
						.Visible = True
						.Tag = j.ToString
					End With
					If Me.mMsgDefault > 0 And Me.mMsgDefault = j Then
						vFrmMsg.AcceptButton = vFrmMsg.Button3
						vFrmMsg.Button3.TabIndex = 0
					End If
					If Me.mMsgCancel > 0 And Me.mMsgCancel = j Then
						vFrmMsg.CancelButton = vFrmMsg.Button3
					End If
				Case 4
					With vFrmMsg.Button4
						.Text = str(j)
						.Width = fontLen * (.Text.Length + 2)
						boxW += .Width
						.Visible = True
						.Tag = j.ToString
					End With
					If Me.mMsgDefault > 0 And Me.mMsgDefault = j Then
						vFrmMsg.AcceptButton = vFrmMsg.Button4
						vFrmMsg.Button4.TabIndex = 0
					End If
					If Me.mMsgCancel > 0 And Me.mMsgCancel = j Then
						vFrmMsg.CancelButton = vFrmMsg.Button4
					End If
			End Select
		Next j

		' Adds one 5-pixel gap per button plus one more; buttons 32 and 64 wide give boxW = 96 +
		' 15 = 111.
		boxW += ((i + 1) * staAbst)

		Dim vSize As System.Drawing.Size

		With vFrmMsg
			' The form only grows to fit the button row and never shrinks.
			If boxW > .ClientSize.Width Then
				vSize.Width = boxW
				vSize.Height = vFrmMsg.ClientSize.Height
				.ClientSize = vSize
			End If
			' Centres the row: with a client width of 300 and boxW 111, posi = 94, Button1.Left =
			' 99 and Button2.Left = 99 + 32 + 5 = 136.
			posi = (.ClientSize.Width - boxW) \ 2

			For j = 1 To i
				Select Case j
					Case 1
						.Button1.Left = posi + staAbst
						posx = posi + staAbst + .Button1.Width + staAbst
					Case 2
						.Button2.Left = posx
						posx += (.Button2.Width + staAbst)
					Case 3
						.Button3.Left = posx
						posx += (.Button3.Width + staAbst)
					Case 4
						.Button4.Left = posx
				End Select
			Next j

        End With
        vFrmMsg.ResumeLayout()
        ' Blocks until the dialog closes; ReturnButton is copied before Close and Dispose.
        vFrmMsg.ShowDialog()
        Me.mReturnButton = vFrmMsg.ReturnButton
        vFrmMsg.Close()
        ' Clears the content so the next call starts empty; the default button returns to 1 and
        ' cancel to 0, while the colours and default texts stay.
        Me.mMsgNr = 0						'Nummer aus der ResiGoSignatur
        Me.mMsgText = ""				'Text in der Zeile Text
        Me.mMsgEinl = ""				'Text in der Zeile Einleitung
        Me.mMsgTitel = ""				'Text in der Zeile Überschrift
        Me.mMIcon = 0
        Me.mMsgBtm1 = ""				'Text des Buttons 1
		Me.mMsgBtm2 = ""				'Text des Buttons 2
		Me.mMsgBtm3 = ""				'Text des Buttons 3
		Me.mMsgBtm4 = ""				'Text des Buttons 4
		Me.mMsgDefault = 1				'Button des Acceptbuttons
		Me.mMsgCancel = 0				'Button des Cancelbuttons
        Me.mMsgSound = ""
        Me.mMsgRichtung = Verlauf.NurFarbe1
        Me.mVar1 = ""
        Me.mVar2 = ""
        Me.mVar3 = ""
        Me.mVar4 = ""

        If vFrmMsg IsNot Nothing Then
            vFrmMsg.Dispose()
            vFrmMsg = Nothing
        End If
    End Sub

	''' <summary>
	''' Returns the text unchanged unless it starts with '~'; then the tilde is removed and the rest
	''' is translated, so '~Tisch' is translated as 'Tisch'. An empty string passes through
	''' unchanged.
	''' </summary>
	Private Function Einschluss(ByVal EText As String) As String
		Einschluss = EText
		If EText.Length > 0 AndAlso EText.Substring(0, 1) = "~" Then
			Einschluss = EText.Substring(1)
			Einschluss = Mu.TransText(Einschluss)
		End If
	End Function

	''' <summary>
	''' Reads the Message row for mMsgNr; if several rows match, the last one read wins. Returns
	''' True when at least one row was read. A text ID of 0 or less means no text, so that button
	''' stays hidden.
	''' </summary>
	Private Function GetMessage() As Boolean
		Dim SQLstr As String

		GetMessage = False
		SQLstr = _
		"SELECT MTextID, ETextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, Icon, Sound, ColorStart, ColorEnd, Richtung " & _
		"FROM  Message " & _
		"WHERE Message_ID = " & Me.mMsgNr.ToString & ";"

		pp.ConSys.ReaderRead(SQLstr)
		Dim MTextID As Integer																'Textreferenz auf die Tabelle Meldungstext
		Dim ETextID As Integer																'Textreferenz auf die Tabelle Einleitung
		Dim TTextID As Integer																'Textreferenz auf die Tabelle Überschrift
		Dim B1TextID As Integer																'Textreferenz auf die Tabelle B1Text
		Dim B2TextID As Integer																'Textreferenz auf die Tabelle B2Text
		Dim B3TextID As Integer																'Textreferenz auf die Tabelle B3Text
		Dim B4TextID As Integer																'Textreferenz auf die Tabelle B4Text
        Dim cSTART As Integer
        Dim cEndE As Integer
		While pp.ConSys.Read
			GetMessage = True
			With pp.ConSys
				MTextID = .GetInt(0)
				ETextID = .GetInt(1)
				TTextID = .GetInt(2)
				B1TextID = .GetInt(3)
				B2TextID = .GetInt(4)
				B3TextID = .GetInt(5)
				B4TextID = .GetInt(6)
				Me.mMsgDefault = .GetInt(7)
				Me.mMsgCancel = .GetInt(8)
                Me.mMIcon = .GetInt(9)
                Me.mMsgSound = .GetString(10)
                cSTART = .GetInt(11)
                cEndE = .GetInt(12)
                ' The value -2830136 keeps the current colour; any other integer is used as an
                ' ARGB value.
                If Not cSTART = -2830136 Then
                    Me.mMsgColorStart = Color.FromArgb(cSTART)
                End If
                If Not cEndE = -2830136 Then
                    Me.mMsgColorEnd = Color.FromArgb(cEndE)
                End If
                ' The stored integer is cast to Verlauf as is, so 0 gives NurFarbe1.
                Me.mMsgRichtung = CType(.GetInt(13), Verlauf)
            End With
		End While

		' The reader is closed before the text lookups open their own readers on the same
		' connection.
		pp.ConSys.ReaderClos()

		' With user language n, each text is read from column Tn and falls back to T0 when that
		' column is empty.
		If Me.getSprache <> 0 Then
			Dim SCol As String = "T" & Me.getSprache
			Dim tSql As String = "SELECT T0, " & SCol & " FROM Multiling WHERE Text_ID = "
			With pp.ConSys
				If MTextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(MTextID) & ";")
					While pp.ConSys.Read
						Me.mMsgText = .GetString(1)
						If Me.mMsgText.Length = 0 Then
							Me.mMsgText = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					' In this branch a missing body text shows a fixed German notice, while the
					' T0-only branch leaves it empty.
					Me.mMsgText = "Kein Meldetext gefunden"
				End If

				If TTextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(TTextID) & ";")
					While pp.ConSys.Read
						Me.mMsgTitel = .GetString(1)
						If Me.mMsgTitel.Length = 0 Then
							Me.mMsgTitel = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					Me.mMsgTitel = ""
				End If

				If ETextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(ETextID) & ";")
					While pp.ConSys.Read
						Me.mMsgEinl = .GetString(1)
						If Me.mMsgEinl.Length = 0 Then
							Me.mMsgEinl = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					Me.mMsgEinl = ""
				End If

				If B1TextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(B1TextID) & ";")
					While pp.ConSys.Read
						Me.mMsgBtm1 = .GetString(1)
						If Me.mMsgBtm1.Length = 0 Then
							Me.mMsgBtm1 = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					Me.mMsgBtm1 = ""
				End If

				If B2TextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(B2TextID) & ";")
					While pp.ConSys.Read
						Me.mMsgBtm2 = .GetString(1)
						If Me.mMsgBtm2.Length = 0 Then
							Me.mMsgBtm2 = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					Me.mMsgBtm2 = ""
				End If

				If B3TextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(B3TextID) & ";")
					While pp.ConSys.Read
						Me.mMsgBtm3 = .GetString(1)
						If Me.mMsgBtm3.Length = 0 Then
							Me.mMsgBtm3 = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					Me.mMsgBtm3 = ""
				End If

				If B4TextID > 0 Then
					pp.ConSys.ReaderRead(tSql & CStr(B4TextID) & ";")
					While pp.ConSys.Read
						Me.mMsgBtm4 = .GetString(1)
						If Me.mMsgBtm4.Length = 0 Then
							Me.mMsgBtm4 = .GetString(0)
						End If
					End While
					pp.ConSys.ReaderClos()
				Else
					Me.mMsgBtm4 = ""
                End If
            End With
        Else
            ' With language 0, only T0 is read, with one scalar query per text ID.
            Dim tSql As String = "SELECT T0 FROM Multiling WHERE Text_ID = "
            With pp.ConSys
                If MTextID > 0 Then
                    Me.mMsgText = .ExecuteSCString(tSql & CStr(MTextID) & ";")
                Else
                    Me.mMsgText = ""
                End If
                If TTextID > 0 Then
                    Me.mMsgTitel = .ExecuteSCString(tSql & CStr(TTextID) & ";")
                Else
                    Me.mMsgTitel = ""
                End If
                If ETextID > 0 Then
                    Me.mMsgEinl = .ExecuteSCString(tSql & CStr(ETextID) & ";")
                Else
                    Me.mMsgEinl = ""
                End If
                If B1TextID > 0 Then
                    Me.mMsgBtm1 = .ExecuteSCString(tSql & CStr(B1TextID) & ";")
                Else
                    Me.mMsgBtm1 = ""
                End If
                If B2TextID > 0 Then
                    Me.mMsgBtm2 = .ExecuteSCString(tSql & CStr(B2TextID) & ";")
                Else
                    Me.mMsgBtm2 = ""
                End If
                If B3TextID > 0 Then
                    Me.mMsgBtm3 = .ExecuteSCString(tSql & CStr(B3TextID) & ";")
                Else
                    Me.mMsgBtm3 = ""
                End If
                If B4TextID > 0 Then
                    Me.mMsgBtm4 = .ExecuteSCString(tSql & CStr(B4TextID) & ";")
                Else
                    Me.mMsgBtm4 = ""
                End If
            End With
        End If

    End Function

End Class
