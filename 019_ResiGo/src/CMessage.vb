' Shows a modal message dialog built either from strings the caller supplies or from a numbered
' record in the Message table, whose text IDs are looked up in the Multiling table for the current
' user language. Callers either set properties and call the parameterless Message, or pass values
' to another Message overload; every path that shows a dialog goes through ZeigeMessage.
' ZeigeMessage fills in the [1] to [4] placeholders, fills and lays out an FrmMessage, shows it
' and stores the result. GetMessage writes into the same fields that the properties expose.
' ZeigeMessage clears most of these fields after every display, so each message must be set up
' again before the next one.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Class CMessage

    ''' <summary>
    ''' These are direction values handed to the form together with Color1 and Color2. GetMessage
    ''' casts the stored integer column straight to this enum, so the members stand for the stored
    ''' numbers 0 to 4 in this order.
    ''' </summary>
    Enum Verlauf
        NurFarbe1
        ObenNachUnten
        UntenNachOben
        LinsNachRechts
        RechtsNachLinks
    End Enum
    ''' <summary>
    ''' Both defaults are passed through Mu.TransText once, when the instance is created, not again
    ''' at each display.
    ''' </summary>
    Dim mdefaultButtonText As String = Mu.TransText("Weiter mit beliebiger Taste")
    Dim mdefaultMessageText As String = Mu.TransText("MELDUNG")

    '**************************************************************************************************
    'Deklaration von Properties
    '**************************************************************************************************
    Private mReturnButton As Integer
    ''' <summary>
    ''' The fields below hold the message being prepared. The properties, the Message overloads or
    ''' GetMessage fill them, and ZeigeMessage reads them and then resets them.
    ''' </summary>
    Private mMsgNr As Integer = 0
    Private mMsgText As String = ""
    Private mMsgEinl As String = ""
    Private mMsgTitel As String = ""
    ''' <summary>
    ''' This is an index into the form's ImageList1, so it must lie within that list's range. Its
    ''' default is 0.
    ''' </summary>
    Private mMIcon As Integer
    Private mMsgBtm1 As String = ""
    Private mMsgBtm2 As String = ""
    Private mMsgBtm3 As String = ""
    Private mMsgBtm4 As String = ""
    ''' <summary>
    ''' DefaultButton and CancelButton are 1-based positions in the list of non-empty button texts,
    ''' not Button1 to Button4 numbers. A value of 0, or a position that has no button, selects
    ''' nothing.
    ''' </summary>
    Private mMsgDefault As Integer
    Private mMsgCancel As Integer
    Private mMsgSound As String = ""
    Private mMsgColorStart As System.Drawing.Color
    Private mMsgColorEnd As System.Drawing.Color
    Private mMsgRichtung As Verlauf

    ''' <summary>
    ''' These values replace the placeholders [1] to [4] in the text, intro and title when the
    ''' message is shown.
    ''' </summary>
    Private mVar1 As String = ""
    Private mVar2 As String = ""
    Private mVar3 As String = ""
    Private mVar4 As String = ""

    Friend Property Color1() As System.Drawing.Color
        Get
            Return mMsgColorStart
        End Get
        Set(ByVal value As System.Drawing.Color)
            mMsgColorStart = value
        End Set
    End Property
    Friend Property Color2() As System.Drawing.Color
        Get
            Return mMsgColorEnd
        End Get
        Set(ByVal value As System.Drawing.Color)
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
    Friend Property MessageText() As String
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
    ''' The setter runs the value through Einschluss, so a value starting with "~" is stripped and
    ''' passed through Mu.TransText first. The getter returns the processed value.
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
    ''' This holds the value read from the form after the last display. It is not part of the reset
    ''' in ZeigeMessage, so it stays until the next display.
    ''' </summary>
    Friend ReadOnly Property ReturnButton() As Integer
        Get
            Return mReturnButton
        End Get
    End Property
    '**************************************************************************************************
    'Deklaration von Methoden
    '**************************************************************************************************
    Private Function getSprache() As Integer
        ' GetMessage treats a result of 0 as the system language. Without a Cnf instance the
        ' language is taken as 0.
        If Not IsNothing(Cnf) Then
            Return Cnf.UserSprache
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Uses whatever the fields currently hold. After an earlier display most of them are blank, so
    ''' unless properties were set, the texts are empty and no button text is assigned.
    ''' </summary>
    Friend Function Message() As Integer 'Es ist davon auszugehen das Message_ID, MsgText usw. Festgelegt wurde
        ZeigeMessage()
        Return mReturnButton
    End Function
    ''' <summary>
    ''' Shows the message only when MessageNr is positive and a Message row exists; a missing row
    ''' returns 0 without showing anything. For MessageNr of 0 or less the function ends without a
    ''' Return, so VB returns the Integer default 0 and mMsgNr stays unchanged.
    ''' </summary>
    Friend Function Message(ByVal MessageNr As Integer) As Integer
        If MessageNr > 0 Then
            mMsgNr = MessageNr
            If GetMessage() Then
                ZeigeMessage()
                Return mReturnButton
            Else
                Return 0
            End If
        End If
    End Function
    ''' <summary>
    ''' Sets the intro to a fixed German phrase and the title and first button to the instance
    ''' defaults. Buttons 2 to 4, the icon, the colors and the default and cancel positions are left
    ''' as they are.
    ''' </summary>
    Friend Function Message(ByVal MsgText As String) As Integer
        mMsgText = MsgText
        mMsgEinl = "Allgemeine Information"
        mMsgTitel = mdefaultMessageText
        mMsgBtm1 = mdefaultButtonText
        ZeigeMessage()
        Return mReturnButton
    End Function
    Friend Function Message(ByVal MsgText As String, ByVal Einleitung As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleitung
        mMsgTitel = mdefaultMessageText
        mMsgBtm1 = mdefaultButtonText
        ZeigeMessage()
        Return mReturnButton
    End Function
    Friend Function Message(ByVal MsgText As String, ByVal Einleitung As String, ByVal Titel As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleitung
        mMsgTitel = Titel
        mMsgBtm1 = mdefaultButtonText
        ZeigeMessage()
        Return mReturnButton
    End Function
    ''' <summary>
    ''' Only the first two buttons are set here. Button3 and Button4 keep their current values,
    ''' which are empty after any earlier display unless they were set through the properties.
    ''' </summary>
    Friend Function Message(ByVal MsgText As String, ByVal Einleit As String, ByVal Titel As String, ByVal Btm1 As String, ByVal Btm2 As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleit
        mMsgTitel = Titel
        mMsgBtm1 = Btm1
        mMsgBtm2 = Btm2
        ZeigeMessage()
        Return mReturnButton
    End Function
    ''' <summary>
    ''' Loads a record into the fields without showing it. This lets a caller change properties or
    ''' placeholder variables first and then call the parameterless Message.
    ''' </summary>
    Friend Function LadeMsg(ByVal MessageNr As Integer) As Boolean
        mMsgNr = MessageNr
        Return GetMessage()
    End Function
    ''' <summary>
    ''' Builds, shows and disposes one dialog in this order: placeholder replacement, copying texts
    ''' and visuals onto the form, collecting non-empty button texts, sizing and tagging buttons,
    ''' widening and centring the row, modal display, then resetting the fields.
    ''' </summary>
    Private Sub ZeigeMessage()
        Dim objFrmMessage As New FrmMessage
        ' Layout stays suspended while sizes and positions change and is resumed just before
        ' showing, so the form is laid out once.
        objFrmMessage.SuspendLayout()
        Dim anBootm() As String
        Dim anzBottonsText As Integer
        Dim it As Integer
        Dim ix As Integer
        Dim imax As Integer
        Dim btnWidth As Integer
        Dim btnAbstand As Integer = 5
        Dim btnTotalWidth As Integer
        Dim Zähler As Integer
        Dim RSch As String = ""

        ' Each placeholder [n] in the text, intro and title becomes the matching variable; button
        ' texts are not changed. For example, "Datei [1] fehlt" with Variablele_1 = "a.txt"
        ' becomes "Datei a.txt fehlt".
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

        With objFrmMessage
            .Text = mMsgTitel
            .Einleitung.Text = mMsgEinl
            .Meldung.Text = mMsgText

            .Verlauf = mMsgRichtung
            .Color1 = mMsgColorStart
            .Color2 = mMsgColorEnd

            .PictureBox1.Image = .ImageList1.Images(mMIcon)
        End With
        ' Slot 0 stays empty, so button texts sit at 1-based positions that match Tag,
        ' DefaultButton and CancelButton.
        ReDim anBootm(0)

        ' Buttontexte zuweisen
        If mMsgBtm1.Length > 0 Then
            ' Each non-empty text goes into the next slot, so gaps close up. If only the Button2
            ' and Button4 texts are set, they take positions 1 and 2 and appear on the form's
            ' Button1 and Button2.
            Zähler = anBootm.GetUpperBound(0) + 1
            ReDim Preserve anBootm(Zähler)
            anBootm(Zähler) = mMsgBtm1
        End If
        If mMsgBtm2.Length > 0 Then
            Zähler = anBootm.GetUpperBound(0) + 1
            ReDim Preserve anBootm(Zähler)
            anBootm(Zähler) = mMsgBtm2
        End If
        If mMsgBtm3.Length > 0 Then
            Zähler = anBootm.GetUpperBound(0) + 1
            ReDim Preserve anBootm(Zähler)
            anBootm(Zähler) = mMsgBtm3
        End If
        If mMsgBtm4.Length > 0 Then
            Zähler = anBootm.GetUpperBound(0) + 1
            ReDim Preserve anBootm(Zähler)
            anBootm(Zähler) = mMsgBtm4
        End If

        ' The upper bound equals the number of collected texts, from 0 to 4. With 0 the loops
        ' below do nothing.
        anzBottonsText = anBootm.GetUpperBound(0)
        ' Font.Size is a Single in points. It is converted to Integer here and used as a rough
        ' width per character. For example, size 8 and text "Ja" give 8 × (2 + 2) = 32 pixels,
        ' where the +2 adds two characters of padding.
        btnWidth = objFrmMessage.Button1.Font.Size
        ' Each position's form button gets the text, a width, a Tag holding its position, and
        ' visibility. It becomes AcceptButton (with TabIndex 0) when its position equals
        ' mMsgDefault, and CancelButton when it equals mMsgCancel.
        For it = 1 To anzBottonsText
            Select Case it
                Case 1
                    With objFrmMessage.Button1
                        .Text = anBootm(it)
                        .Width = btnWidth * (.Text.Length + 2)
                        btnTotalWidth += .Width
                        .Visible = True
                        .Tag = it.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = it Then
                        objFrmMessage.AcceptButton = objFrmMessage.Button1
                        objFrmMessage.Button1.TabIndex = 0
                    End If
                    If (mMsgCancel > 0 And mMsgCancel = it) Then
                        objFrmMessage.CancelButton = objFrmMessage.Button1
                    End If
                Case 2
                    With objFrmMessage.Button2
                        .Text = anBootm(it)
                        .Width = btnWidth * (.Text.Length + 2)
                        btnTotalWidth += .Width
                        .Visible = True
                        .Tag = it.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = it Then
                        objFrmMessage.AcceptButton = objFrmMessage.Button2
                        objFrmMessage.Button2.TabIndex = 0
                    End If
                    If (mMsgCancel > 0 And mMsgCancel = it) Then
                        objFrmMessage.CancelButton = objFrmMessage.Button2
                    End If
                Case 3
                    With objFrmMessage.Button3
                        .Text = anBootm(it)
                        .Width = btnWidth * (.Text.Length + 2)
                        btnTotalWidth += .Width
                        .Visible = True
                        .Tag = it.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = it Then
                        objFrmMessage.AcceptButton = objFrmMessage.Button3
                        objFrmMessage.Button3.TabIndex = 0
                    End If
                    If (mMsgCancel > 0 And mMsgCancel = it) Then
                        objFrmMessage.CancelButton = objFrmMessage.Button3
                    End If
                Case 4
                    With objFrmMessage.Button4
                        .Text = anBootm(it)
                        .Width = btnWidth * (.Text.Length + 2)
                        btnTotalWidth += .Width
                        .Visible = True
                        .Tag = it.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = it Then
                        objFrmMessage.AcceptButton = objFrmMessage.Button4
                        objFrmMessage.Button4.TabIndex = 0
                    End If
                    If mMsgCancel > 0 And mMsgCancel = it Then
                        objFrmMessage.CancelButton = objFrmMessage.Button4
                    End If
            End Select
        Next
        ' The total row width adds one gap before each button and one after the last. For example,
        ' widths 32 and 48 give 80 + 3 × 5 = 95.
        btnTotalWidth = btnTotalWidth + ((anzBottonsText + 1) * btnAbstand)
        With objFrmMessage
            ' The form only grows, and only to exactly the row width; its height stays the same.
            If btnTotalWidth > .ClientSize.Width Then
                Dim es As New System.Drawing.Size
                es.Width = btnTotalWidth
                es.Height = objFrmMessage.ClientSize.Height
                .ClientSize = es
            End If
            ' Integer division centres the row. For example, a client width of 300 and a total of
            ' 95 give (300 - 95) \ 2 = 102, so Button1 starts at 107 and Button2 at 107 + 32 + 5 =
            ' 144.
            Dim btnAnfang As Integer = (.ClientSize.Width - btnTotalWidth) \ 2
            ' ix holds the left edge for the next button. This works because the collection step
            ' fills positions from 1 upward with no gaps.
            For imax = 1 To anzBottonsText
                Select Case imax
                    Case 1
                        .Button1.Left = btnAnfang + btnAbstand
                        ix = btnAnfang + btnAbstand + .Button1.Width + btnAbstand
                    Case 2
                        .Button2.Left = ix
                        ix = ix + .Button2.Width + btnAbstand
                    Case 3
                        .Button3.Left = ix
                        ix = ix + .Button3.Width + btnAbstand
                    Case 4
                        .Button4.Left = ix
                End Select
            Next imax
        End With
        objFrmMessage.ResumeLayout()
        ' ShowDialog blocks until the form closes. The result is then read from the form's
        ' ReturnButton before the form is closed and disposed.
        objFrmMessage.ShowDialog()
        mReturnButton = objFrmMessage.ReturnButton
        objFrmMessage.Close()

        ' After each display the fields are reset: the default position becomes 1, cancel becomes
        ' 0 and the direction becomes NurFarbe1. Color1 and Color2 are not reset, so they carry
        ' over to the next message.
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
        If Not objFrmMessage Is Nothing Then
            objFrmMessage.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' A leading "~" is removed and the rest is passed to Mu.TransText; for example, "~Datei" gives
    ''' Mu.TransText("Datei"). Any other value, including the empty string, is returned unchanged.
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
    ''' Reads one Message record for mMsgNr, then resolves its seven text IDs through Multiling. It
    ''' returns True only when the Message query produced a row. The text lookup runs either way, so
    ''' with no row all IDs stay 0 and the texts are cleared or replaced by the notice below.
    ''' </summary>
    Private Function GetMessage() As Boolean
        'MsgText, Einleitung, Titel, Button 1, 2, 3, 4, Icon, Sound kommt aus  der Tabelle Message


        Dim readString As String
        Dim sqlstr As String
        Dim rsMessage As OleDbDataReader
        Dim nrM As Integer
        Dim nrE As Integer
        Dim nrT As Integer
        Dim nrB1 As Integer
        Dim nrB2 As Integer
        Dim nrB3 As Integer
        Dim nrB4 As Integer
        Dim bRet As Boolean = False

        readString = "SELECT MTextID, ETextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID, DefaultButton, CancelButton, Icon, Sound, ColorStart, ColorEnd, Richtung " &
                         "FROM  Message " &
                         "WHERE Message_ID = " & mMsgNr.ToString & ";"

        rsMessage = ConSys.ReaderRead(readString)
        ' If several rows match, each one overwrites the fields and the last one wins.
        Do While rsMessage.Read
            bRet = True
            With Fl
                nrM = .GetInt(0, rsMessage)
                nrE = .GetInt(1, rsMessage)
                nrT = .GetInt(2, rsMessage)
                nrB1 = .GetInt(3, rsMessage)
                nrB2 = .GetInt(4, rsMessage)
                nrB3 = .GetInt(5, rsMessage)
                nrB4 = .GetInt(6, rsMessage)

                mMsgDefault = .GetInt(7, rsMessage)
                mMsgCancel = .GetInt(8, rsMessage)
                mMIcon = .GetInt(9, rsMessage)
                mMsgSound = .GetString(10, rsMessage)
                ' The color columns hold 32-bit ARGB integers, which Color.FromArgb turns back
                ' into colors.
                mMsgColorStart = Drawing.Color.FromArgb(.GetInt(11, rsMessage))
                mMsgColorEnd = Drawing.Color.FromArgb(.GetInt(12, rsMessage))
                mMsgRichtung = CType(.GetInt(13, rsMessage), Verlauf)
            End With
        Loop

        ConSys.ReaderClos(rsMessage)

        ' A non-zero language reads column T<n> next to T0. For example, language 2 and ID 57 give
        ' "SELECT T0, T2 FROM Multiling WHERE Text_ID = 57;".
        If getSprache() <> 0 Then 'Es ist nicht SystemSprache, dann hole alle Texte aus dem Resschwung
            Dim rsTextSp As String = "T" & getSprache()
            Dim readT As String = "SELECT T0, " & rsTextSp & " FROM Multiling WHERE Text_ID = "
            With Fl
                If nrM > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrM & ";")
                    Do While rsMessage.Read
                        ' An empty T<n> value falls back to T0. If Multiling has no row for the
                        ' ID, the field keeps its previous value.
                        mMsgText = .GetString(1, rsMessage)
                        If mMsgText.Length = 0 Then
                            mMsgText = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    ' In this branch a text ID of 0 gives a fixed German notice instead of an
                    ' empty text, unlike the system-language branch below.
                    mMsgText = "Kein Meldetext gefunden"
                End If

                ' The title, intro and four buttons follow the same pattern as the message text,
                ' except that a text ID of 0 clears the field.
                If nrT > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrT & ";")
                    Do While rsMessage.Read
                        mMsgTitel = .GetString(1, rsMessage)
                        If mMsgTitel.Length = 0 Then
                            mMsgTitel = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    mMsgTitel = ""
                End If

                If nrE > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrE & ";")
                    Do While rsMessage.Read
                        mMsgEinl = .GetString(1, rsMessage)
                        If mMsgEinl.Length = 0 Then
                            mMsgEinl = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    mMsgEinl = ""
                End If

                If nrB1 > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrB1 & ";")
                    Do While rsMessage.Read
                        mMsgBtm1 = .GetString(1, rsMessage)
                        If mMsgBtm1.Length = 0 Then
                            mMsgBtm1 = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    mMsgBtm1 = ""
                End If

                If nrB2 > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrB2 & ";")
                    Do While rsMessage.Read
                        mMsgBtm2 = .GetString(1, rsMessage)
                        If mMsgBtm2.Length = 0 Then
                            mMsgBtm2 = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    mMsgBtm2 = ""
                End If

                If nrB3 > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrB3 & ";")
                    Do While rsMessage.Read
                        mMsgBtm3 = .GetString(1, rsMessage)
                        If mMsgBtm3.Length = 0 Then
                            mMsgBtm3 = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    mMsgBtm3 = ""
                End If

                If nrB4 > 0 Then
                    rsMessage = ConSys.ReaderRead(readT & nrB4 & ";")
                    Do While rsMessage.Read
                        mMsgBtm4 = .GetString(1, rsMessage)
                        If mMsgBtm4.Length = 0 Then
                            mMsgBtm4 = .GetString(0, rsMessage)
                        End If
                    Loop
                    ConSys.ReaderClos(rsMessage)
                Else
                    mMsgBtm4 = ""
                End If
            End With
        Else
            ' For the system language, only T0 is read, as a single value through ExecuteSCString.
            ' A text ID of 0 gives an empty string without any query.
            Dim readTSys As String = "SELECT T0 FROM Multiling WHERE Text_ID = "
            With ConSys
                If nrM > 0 Then
                    mMsgText = .ExecuteSCString(readTSys & nrM & ";")
                Else
                    mMsgText = ""
                End If
                If nrT > 0 Then
                    mMsgTitel = .ExecuteSCString(readTSys & nrT & ";")
                Else
                    mMsgTitel = ""
                End If

                If nrE > 0 Then
                    mMsgEinl = .ExecuteSCString(readTSys & nrE & ";")
                Else
                    mMsgEinl = ""
                End If

                If nrB1 > 0 Then
                    mMsgBtm1 = .ExecuteSCString(readTSys & nrB1 & ";")
                Else
                    mMsgBtm1 = ""
                End If

                If nrB2 > 0 Then
                    mMsgBtm2 = .ExecuteSCString(readTSys & nrB2 & ";")
                Else
                    mMsgBtm2 = ""
                End If

                If nrB3 > 0 Then
                    mMsgBtm3 = .ExecuteSCString(readTSys & nrB3 & ";")
                Else
                    mMsgBtm3 = ""
                End If
                If nrB4 > 0 Then
                    mMsgBtm4 = .ExecuteSCString(readTSys & nrB4 & ";")
                Else
                    mMsgBtm4 = ""
                End If
            End With
        End If
        Return bRet
    End Function

End Class
