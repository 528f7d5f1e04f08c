''' <summary>
''' Builds and shows a modal message dialog (clsFrmMessage) and returns the number of the button the
''' user chose. The dialog text, intro, title, up to four button labels, icon, colors and gradient
''' come either from the properties and the string overloads of Message, or from GetMessage, which
''' reads a Message row by number and resolves its text IDs through the Multiling table in the
''' user's language. ZeigeMessage is the single display path: it replaces the placeholders [1] to
''' [4] with the Variablele values, packs the non-empty button labels, sizes and centres the
''' buttons, shows the form and stores its ReturnButton. It then resets most fields, so placeholder
''' values and properties must be set before each call to Message, and they are gone after it. The
''' colors and mReturnButton are not reset and carry over to the next dialog.
''' </summary>
Friend Class CMessage
#Region "Defaulteinstellungen Buttontext und Message bei leerem Aufruf"
    ''' <summary>
    ''' Passed through Mu.TransText once, when the instance is created. The string overloads of
    ''' Message use these for the title and the first button.
    ''' </summary>
    Private mdefaultButtonText As String = Mu.TransText("Weiter mit beliebiger Taste")
    Private mdefaultMessageText As String = Mu.TransText("MELDUNG")
#End Region

#Region " Variablen "
    ''' <summary>
    ''' Copied from the form after ShowDialog. It keeps the result of the last dialog until the next
    ''' one is shown.
    ''' </summary>
    Private mReturnButton As Integer
    ''' <summary>
    ''' Key of the Message row that GetMessage queries. ZeigeMessage sets it back to 0 after each
    ''' display.
    ''' </summary>
    Private mMsgNr As Integer = 0
    Private mMsgText As String = ""
    Private mMsgEinl As String = ""
    Private mMsgTitel As String = ""
    ''' <summary>
    ''' Index into the form's ImageList1. It must be a valid index there when the dialog is shown.
    ''' </summary>
    Private mMIcon As Integer
    Private mMsgBtm1 As String = ""
    Private mMsgBtm2 As String = ""
    Private mMsgBtm3 As String = ""
    Private mMsgBtm4 As String = ""
    ''' <summary>
    ''' 1-based position among the shown (packed) buttons, with 0 meaning none. It starts at 0 but
    ''' is reset to 1 after every display, so later dialogs default to the first button.
    ''' </summary>
    Private mMsgDefault As Integer
    ''' <summary>
    ''' Same numbering as mMsgDefault, with 0 meaning no cancel button. It is reset to 0 after each
    ''' display.
    ''' </summary>
    Private mMsgCancel As Integer
    Private mMsgSound As String = ""
    ''' <summary>
    ''' Not reset by ZeigeMessage, so a color set for one dialog stays for the following ones.
    ''' GetMessage overwrites it only when the stored value is not the skip value.
    ''' </summary>
    Private mMsgColorStart As Color = SystemColors.GradientActiveCaption
    Private mMsgColorEnd As Color = SystemColors.GradientInactiveCaption
    Private mMsgRichtung As Verlauf = Verlauf.NurFarbe1
    ''' <summary>
    ''' Substitution values for the placeholders [1] to [4] in the text, intro and title. They are
    ''' already processed by Einschluss when stored.
    ''' </summary>
    Private mVar1 As String = ""
    Private mVar2 As String = ""
    Private mVar3 As String = ""
    Private mVar4 As String = ""
#End Region
    Friend Property Color1() As Color
        Get
            Return mMsgColorStart
        End Get
        Set(ByVal value As Color)
            mMsgColorStart = value
        End Set
    End Property

    Friend Property Color2() As Color
        Get
            Return mMsgColorEnd
        End Get
        Set(ByVal value As Color)
            mMsgColorEnd = value
        End Set
    End Property

    Friend Property VerlaufRichtung() As Verlauf
        Get
            Return mMsgRichtung
        End Get
        Set(ByVal value As Verlauf)
            mMsgRichtung = value
        End Set
    End Property

    Friend Property CancelButton() As Integer
        Get
            Return mMsgCancel
        End Get
        Set(ByVal value As Integer)
            mMsgCancel = value
        End Set
    End Property

    Friend Property DefaultButton() As Integer
        Get
            Return mMsgDefault
        End Get
        Set(ByVal value As Integer)
            mMsgDefault = value
        End Set
    End Property

    Friend Property Icon() As Integer
        Get
            Return mMIcon
        End Get
        Set(ByVal value As Integer)
            mMIcon = value
        End Set
    End Property

    Friend Property MessageNr() As Integer
        Get
            Return mMsgNr
        End Get
        Set(ByVal value As Integer)
            mMsgNr = value
        End Set
    End Property

    Friend Property [MessageText]() As String
        Get
            Return mMsgText
        End Get
        Set(ByVal value As String)
            mMsgText = value
        End Set
    End Property

    Friend Property Einleitung() As String
        Get
            Return mMsgEinl
        End Get
        Set(ByVal value As String)
            mMsgEinl = value
        End Set
    End Property

    Friend Property Titel() As String
        Get
            Return mMsgTitel
        End Get
        Set(ByVal value As String)
            mMsgTitel = value
        End Set
    End Property

    Friend Property Button1() As String
        Get
            Return mMsgBtm1
        End Get
        Set(ByVal value As String)
            mMsgBtm1 = value
        End Set
    End Property

    Friend Property Button2() As String
        Get
            Return mMsgBtm2
        End Get
        Set(ByVal value As String)
            mMsgBtm2 = value
        End Set
    End Property

    Friend Property Button3() As String
        Get
            Return mMsgBtm3
        End Get
        Set(ByVal value As String)
            mMsgBtm3 = value
        End Set
    End Property

    Friend Property Button4() As String
        Get
            Return mMsgBtm4
        End Get
        Set(ByVal value As String)
            mMsgBtm4 = value
        End Set
    End Property

    Friend Property Sound() As String
        Get
            Return mMsgSound
        End Get
        Set(ByVal value As String)
            mMsgSound = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the value after Einschluss, so a leading "~" makes the stored value a
    ''' translated text. The getter returns that processed value, not the raw input.
    ''' </summary>
    Friend Property Variablele_1() As String
        Get
            Return mVar1
        End Get
        Set(ByVal value As String)
            mVar1 = Einschluss(value)
        End Set
    End Property

    Friend Property Variablele_2() As String
        Get
            Return mVar2
        End Get
        Set(ByVal value As String)
            mVar2 = Einschluss(value)
        End Set
    End Property

    Friend Property Variablele_3() As String
        Get
            Return mVar3
        End Get
        Set(ByVal value As String)
            mVar3 = Einschluss(value)
        End Set
    End Property

    Friend Property Variablele_4() As String
        Get
            Return mVar4
        End Get
        Set(ByVal value As String)
            mVar4 = Einschluss(value)
        End Set
    End Property

    ''' <summary>
    ''' Holds the button chosen in the most recent dialog. It is 0 until a dialog has been shown.
    ''' </summary>
    Friend ReadOnly Property [ReturnButton]() As Integer
        Get
            Return mReturnButton
        End Get
    End Property

    ''' <summary>
    ''' Returns 0 when pp is Nothing. A result of 0 makes GetMessage read only column T0.
    ''' </summary>
    Private Function getSprache() As Integer
        If Not IsNothing(pp) Then
            Return pp.Usersprache
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Shows whatever is currently in the fields, for example after LadeMsg or after setting
    ''' properties. It returns the button chosen.
    ''' </summary>
    Friend Overloads Function Message() As Integer
        Me.ZeigeMessage()
        Return Me.mReturnButton
    End Function

    ''' <summary>
    ''' Returns 0 without showing anything when MessageNr is 0 or negative, or when no Message row
    ''' matches. In those cases mMsgNr is changed only if MessageNr is positive.
    ''' </summary>
    Friend Overloads Function Message(ByVal MessageNr As Integer) As Integer
        Dim ReturnButtonValue As Integer = 0
        If MessageNr > 0 Then
            mMsgNr = MessageNr
            If GetMessage() = True Then
                Me.ZeigeMessage()
                ReturnButtonValue = Me.mReturnButton
            Else
                ReturnButtonValue = 0
            End If
        End If
        Return ReturnButtonValue
    End Function

    ''' <summary>
    ''' Uses a fixed intro and the default title and button. Buttons 2 to 4 keep any values set
    ''' through the properties, which are otherwise empty after a previous display.
    ''' </summary>
    Friend Overloads Function Message(ByVal MsgText As String) As Integer
        mMsgText = MsgText
        mMsgEinl = "Allgemeine Information"
        mMsgTitel = mdefaultMessageText
        mMsgBtm1 = mdefaultButtonText
        Me.ZeigeMessage()
        Return mReturnButton
    End Function

    Friend Overloads Function Message(ByVal MsgText As String, ByVal Einleitung As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleitung
        mMsgTitel = mdefaultMessageText
        mMsgBtm1 = mdefaultButtonText
        Me.ZeigeMessage()
        Return mReturnButton
    End Function

    Friend Overloads Function Message(ByVal MsgText As String, ByVal Einleitung As String, ByVal Titel As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleitung
        mMsgTitel = Titel
        mMsgBtm1 = mdefaultButtonText
        Me.ZeigeMessage()
        Return mReturnButton
    End Function

    ''' <summary>
    ''' Only the first two buttons are set here. Button3 and Button4 stay as they were.
    ''' </summary>
    Friend Overloads Function Message(ByVal MsgText As String, ByVal Einleit As String, ByVal Titel As String, ByVal Btm1 As String, ByVal Btm2 As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleit
        mMsgTitel = Titel
        mMsgBtm1 = Btm1
        mMsgBtm2 = Btm2
        Me.ZeigeMessage()
        Return mReturnButton
    End Function

    ''' <summary>
    ''' Loads a message without showing it, so the caller can set Variablele_1 to Variablele_4 and
    ''' then call Message(). It returns False when no row was found.
    ''' </summary>
    Friend Function LadeMsg(ByVal MessageNr As Integer) As Boolean
        mMsgNr = MessageNr
        LadeMsg = Me.GetMessage()
    End Function

    ''' <summary>
    ''' Display path shared by every Message overload. Layout is suspended while the controls are
    ''' filled, and all fields except the colors and mReturnButton are cleared after the dialog
    ''' closes.
    ''' </summary>
    Private Sub ZeigeMessage()
        Dim frmMsg As New clsFrmMessage()
        Dim sStr() As String
        Dim abst, i, ii, x As Integer
        Dim breite As Integer = 0
        frmMsg.SuspendLayout()

        abst = 5
        Dim FontGroesse As Integer

        ' Placeholders are replaced in the order [1] to [4], so a value inserted for [1] that
        ' itself contains "[2]" is replaced again in the next step. For example, "Datei [1] fehlt"
        ' with mVar1 "a.txt" becomes "Datei a.txt fehlt".
        mMsgText = mMsgText.Replace("[1]", mVar1)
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

        With frmMsg
            .Raster1.ButtonText = mMsgTitel
            .Einleitung.Text = mMsgEinl
            .Meldung.Text = mMsgText
            .Verlauf = mMsgRichtung
            .Color1 = mMsgColorStart
            .Color2 = mMsgColorEnd
            .PictureBox1.Image = .ImageList1.Images(mMIcon)
        End With

        ' sStr(0) stays unused, and the labels are appended from index 1 skipping empty ones, so
        ' the buttons shift left. For example, Btm1 "Ja", Btm2 "" and Btm3 "Nein" give
        ' sStr(1)="Ja" and sStr(2)="Nein", shown on Button1 and Button2. DefaultButton and
        ' CancelButton refer to these packed positions.
        ReDim sStr(0)
        If mMsgBtm1.Length > 0 Then
            x = sStr.GetUpperBound(0) + 1
            ReDim Preserve sStr(x)
            sStr(x) = mMsgBtm1
        End If

        If mMsgBtm2.Length > 0 Then
            x = sStr.GetUpperBound(0) + 1
            ReDim Preserve sStr(x)
            sStr(x) = mMsgBtm2
        End If

        If mMsgBtm3.Length > 0 Then
            x = sStr.GetUpperBound(0) + 1
            ReDim Preserve sStr(x)
            sStr(x) = mMsgBtm3
        End If

        If mMsgBtm4.Length > 0 Then
            x = sStr.GetUpperBound(0) + 1
            ReDim Preserve sStr(x)
            sStr(x) = mMsgBtm4
        End If
        ' Number of non-empty labels, from 0 to 4. With 0 the loops below do nothing and no button
        ' is made visible here.
        ii = sStr.GetUpperBound(0)
        ' Font size rounded to an integer and used as a rough width per character.
        FontGroesse = CInt(frmMsg.Button1.Font.Size)


        For i = 1 To ii
            Select Case i
                Case 1
                    With frmMsg.Button1
                        .Text = sStr(i)
                        ' Width is the font size times the characters plus 2. For example, size 9
                        ' and "Abbrechen" (9 characters) give 9 × 11 = 99 pixels.
                        .Width = FontGroesse * (.Text.Length + 2)
                        breite += .Width
                        .Visible = True
                        ' The Tag records the packed position of the button as text.
                        .Tag = i.ToString
                    End With
                    ' Setting TabIndex to 0 puts the default button first in the tab order besides
                    ' making it the AcceptButton.
                    If ((mMsgDefault > 0) And (mMsgDefault = i)) Then
                        frmMsg.AcceptButton = frmMsg.Button1
                        frmMsg.Button1.TabIndex = 0
                    End If
                    If ((mMsgCancel > 0) And (mMsgCancel = i)) Then
                        frmMsg.CancelButton = frmMsg.Button1
                    End If
                Case 2
                    With frmMsg.Button2
                        .Text = sStr(i)
                        .Width = FontGroesse * (.Text.Length + 2)
                        breite += .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    If ((mMsgDefault > 0) And (mMsgDefault = i)) Then
                        frmMsg.AcceptButton = frmMsg.Button2
                        frmMsg.Button2.TabIndex = 0
                    End If
                    If ((mMsgCancel > 0) And (mMsgCancel = i)) Then
                        frmMsg.CancelButton = frmMsg.Button2
                    End If
                Case 3
                    With frmMsg.Button3
                        .Text = sStr(i)
                        .Width = FontGroesse * (.Text.Length + 2)
                        breite += .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    If ((mMsgDefault > 0) And (mMsgDefault = i)) Then
                        frmMsg.AcceptButton = frmMsg.Button3
                        frmMsg.Button3.TabIndex = 0
                    End If
                    If ((mMsgCancel > 0) And (mMsgCancel = i)) Then
                        frmMsg.CancelButton = frmMsg.Button3
                    End If
                Case 4
                    With frmMsg.Button4
                        .Text = sStr(i)
                        .Width = FontGroesse * (.Text.Length + 2)
                        breite += .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    If ((mMsgDefault > 0) And (mMsgDefault = i)) Then
                        frmMsg.AcceptButton = frmMsg.Button4
                        frmMsg.Button4.TabIndex = 0
                    End If
                    If ((mMsgCancel > 0) And (mMsgCancel = i)) Then
                        frmMsg.CancelButton = frmMsg.Button4
                    End If
            End Select
        Next
        ' The total row width is the sum of button widths plus ii + 1 gaps of abst. For example,
        ' buttons of 99 and 45 give 144 + 3 × 5 = 159.
        breite += ((ii + 1) * abst)
        With frmMsg
            Dim ButtonWidth, sabstd As Integer
            Dim FS As System.Drawing.Size
            ' The form is only widened, never narrowed, and its height is kept.
            If breite > .ClientSize.Width Then
                FS.Width = breite
                FS.Height = frmMsg.ClientSize.Height
                .ClientSize = FS
            End If


            ' Despite the name, this is the left margin: half of the spare client width. For
            ' example, a client width of 300 and breite 159 give 70, so Button1.Left is 75 and the
            ' row is centred.
            ButtonWidth = (.ClientSize.Width - breite) \ 2

            ' sabstd tracks the left edge of the next button, advancing by each width plus one
            ' gap.
            For i = 1 To ii
                Select Case i
                    Case 1
                        .Button1.Left = ButtonWidth + abst
                        sabstd = ButtonWidth + abst + .Button1.Width + abst
                    Case 2
                        .Button2.Left = sabstd
                        sabstd = sabstd + .Button2.Width + abst
                    Case 3
                        .Button3.Left = sabstd
                        sabstd = sabstd + .Button3.Width + abst
                    Case 4
                        .Button4.Left = sabstd
                End Select
            Next
        End With
        frmMsg.ResumeLayout()
        ' ShowDialog blocks until the form closes, so the ReturnButton read on the next line is
        ' the user's choice.
        frmMsg.ShowDialog()
        mReturnButton = frmMsg.ReturnButton
        frmMsg.Close()

        ' Resets the fields so the next Message call starts from empty labels and no placeholders.
        ' mMsgDefault becomes 1 rather than its initial 0.
        mMsgNr = 0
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
        If frmMsg IsNot Nothing Then
            frmMsg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' A value starting with "~" has the tilde removed and the rest passed to Mu.TransText, so
    ''' "~Datei" becomes Mu.TransText("Datei"). Any other value, including "", is returned
    ''' unchanged.
    ''' </summary>
    Private Function Einschluss(ByVal EText As String) As String
        Einschluss = EText
        If EText.Length > 0 Then
            If EText.Substring(0, 1) = "~" Then
                Einschluss = EText.Substring(1)
                Einschluss = Mu.TransText(Einschluss)
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the Message row for mMsgNr, storing its text IDs locally and its button, icon, sound,
    ''' color and gradient settings directly in the fields. It then turns each text ID into a string
    ''' from Multiling. It returns True only when at least one row was read.
    ''' </summary>
    Private Function GetMessage() As Boolean
        GetMessage = False
        Dim sqlStr As String = "SELECT MTextID, ETextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, Icon, Sound, ColorStart, ColorEnd, Richtung FROM " & _
            " Message" & " WHERE Message_ID = " & mMsgNr.ToString & ";"

        Dim reader As OleDb.OleDbDataReader
        Dim Rst As Integer
        Dim Eint As Integer
        Dim TItel As Integer
        Dim Button1 As Integer
        Dim Button2 As Integer
        Dim Button3 As Integer
        Dim Button4 As Integer
        Dim colorS As Integer
        Dim colorE As Integer
        reader = pp.ConSys.ReaderRead(sqlStr)
        ' If several rows match, the last one wins. If none match, every text ID stays 0, so the
        ' text fields below are cleared or given the fixed fallback text.
        Do While reader.Read

            GetMessage = True
            With pp.ConSys
                Rst = .GetInt(0, reader)
                Eint = .GetInt(1, reader)
                TItel = .GetInt(2, reader)
                Button1 = .GetInt(3, reader)
                Button2 = .GetInt(4, reader)
                Button3 = .GetInt(5, reader)
                Button4 = .GetInt(6, reader)
                mMsgDefault = .GetInt(7, reader)
                mMsgCancel = .GetInt(8, reader)
                mMIcon = .GetInt(9, reader)
                mMsgSound = .GetString(10, reader)
                colorS = .GetInt(11, reader)
                colorE = .GetInt(12, reader)
                ' A stored color equal to this particular value leaves the current color
                ' unchanged. Any other value is taken as an ARGB integer.
                If colorS <> -2830136 Then
                    mMsgColorStart = System.Drawing.Color.FromArgb(colorS)
                End If
                If colorE <> -2830136 Then
                    mMsgColorEnd = System.Drawing.Color.FromArgb(colorE)
                End If
                ' Column 13 is converted directly to a Verlauf value.
                mMsgRichtung = CType(.GetInt(13, reader), Verlauf)
            End With
        Loop
        pp.ConSys.ReaderClos(reader)
        ' For a non-zero language n, the query reads both T0 and Tn. For example, language 2 and
        ' ID 57 give "SELECT T0, T2 FROM Multiling WHERE Text_ID = 57;", with T0 used whenever Tn
        ' is empty.
        If getSprache() <> 0 Then
            Dim Fieldname As String = "T" & getSprache()
            Dim ReadCom As String = "SELECT T0, " & Fieldname & " FROM Multiling WHERE Text_ID = "
            With pp.ConSys
                If Rst > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & Rst & ";")
                    Do While reader.Read
                        mMsgText = .GetString(1, reader)
                        If mMsgText.Length = 0 Then
                            mMsgText = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    ' When there is no text ID, this branch shows a fixed notice, while the
                    ' T0-only branch below leaves the text empty.
                    mMsgText = "Kein Meldetext gefunden"
                End If
                If TItel > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & TItel & ";")
                    Do While reader.Read
                        mMsgTitel = .GetString(1, reader)
                        If mMsgTitel.Length = 0 Then
                            mMsgTitel = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    ' A missing ID clears the field, so a title or label left from an earlier call
                    ' is not shown.
                    mMsgTitel = ""
                End If
                If Eint > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & Eint & ";")
                    Do While reader.Read
                        mMsgEinl = .GetString(1, reader)
                        If mMsgEinl.Length = 0 Then
                            mMsgEinl = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    mMsgEinl = ""
                End If
                ' The button labels are resolved like the other texts. An ID of 0 leaves that
                ' label empty, and ZeigeMessage then skips the button.
                If Button1 > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & Button1 & ";")
                    Do While reader.Read
                        mMsgBtm1 = .GetString(1, reader)
                        If mMsgBtm1.Length = 0 Then
                            mMsgBtm1 = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    mMsgBtm1 = ""
                End If
                If Button2 > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & Button2 & ";")
                    Do While reader.Read
                        mMsgBtm2 = .GetString(1, reader)
                        If mMsgBtm2.Length = 0 Then
                            mMsgBtm2 = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    mMsgBtm2 = ""
                End If
                If Button3 > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & Button3 & ";")
                    Do While reader.Read
                        mMsgBtm3 = .GetString(1, reader)
                        If mMsgBtm3.Length = 0 Then
                            mMsgBtm3 = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    mMsgBtm3 = ""
                End If
                If Button4 > 0 Then
                    reader = pp.ConSys.ReaderRead(ReadCom & Button4 & ";")
                    Do While reader.Read
                        mMsgBtm4 = .GetString(1, reader)
                        If mMsgBtm4.Length = 0 Then
                            mMsgBtm4 = .GetString(0, reader)
                        End If
                    Loop
                    pp.ConSys.ReaderClos(reader)
                Else
                    mMsgBtm4 = ""
                End If
            End With
        Else
            ' For language 0, each text is one scalar query on T0, with no fallback needed.
            Dim ReadCom As String = "SELECT T0 FROM Multiling WHERE Text_ID = "
            With pp.ConSys
                If Rst > 0 Then
                    mMsgText = .ExecuteSCString(ReadCom & Rst & ";")
                Else
                    mMsgText = ""
                End If
                If TItel > 0 Then
                    mMsgTitel = .ExecuteSCString(ReadCom & TItel & ";")
                Else
                    mMsgTitel = ""
                End If
                If Eint > 0 Then
                    mMsgEinl = .ExecuteSCString(ReadCom & Eint & ";")
                Else
                    mMsgEinl = ""
                End If
                If Button1 > 0 Then
                    mMsgBtm1 = .ExecuteSCString(ReadCom & Button1 & ";")
                Else
                    mMsgBtm1 = ""
                End If
                If Button2 > 0 Then
                    mMsgBtm2 = .ExecuteSCString(ReadCom & Button2 & ";")
                Else
                    mMsgBtm2 = ""
                End If
                If Button3 > 0 Then
                    mMsgBtm3 = .ExecuteSCString(ReadCom & Button3 & ";")
                Else
                    mMsgBtm3 = ""
                End If
                If Button4 > 0 Then
                    mMsgBtm4 = .ExecuteSCString(ReadCom & Button4 & ";")
                Else
                    mMsgBtm4 = ""
                End If
            End With
        End If

    End Function

    ''' <summary>
    ''' Values stored in the Richtung column and passed to the form's Verlauf property together with
    ''' Color1 and Color2. ZeigeMessage resets the field to NurFarbe1 after each display.
    ''' </summary>
    Friend Enum Verlauf
        NurFarbe1 = 0
        ObenNachUnten = 1
        UntenNachOben = 2
        LinsNachRechts = 3
        RechtsNachLinks = 4
    End Enum

End Class
