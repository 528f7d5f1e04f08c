''' <summary>
''' Shows a modal message form (FrmMessage), using either text the caller passes in or a record
''' loaded by number from the Message table, with its texts looked up in the Multiling table.
''' Callers either set properties or call LadeMsg, then call a Message overload. Every display goes
''' through ZeigeMessage, which fills placeholders [1] to [4] from the Variablele values, sizes and
''' centres up to four buttons, shows the form, keeps the pressed button in ReturnButton and then
''' clears most fields. Each setting therefore lasts for one display only, except Color1 and Color2,
''' which are never cleared. Variablele values must be set before each call.
''' </summary>
Public Class CMessage


#Region "Variablen"
    ''' <summary>
    ''' Passed to the form's Verlauf property. GetMessage fills it from an integer column, so the
    ''' stored numbers follow this declaration order, from 0 (NurFarbe1) to 4. NurFarbe1 is the
    ''' value restored after each display.
    ''' </summary>
    Public Enum Verlauf
        NurFarbe1
        ObenNachUnten
        UntenNachOben
        LinsNachRechts
        RechtsNachLinks
    End Enum

    ''' <summary>
    ''' Both defaults are computed through Mu.TransText once per instance and are used by the
    ''' overloads that take only text.
    ''' </summary>
    Dim mdefaultButtonText As String = Mu.TransText("Weiter mit beliebiger Taste")
    Dim mdefaultMessageText As String = Mu.TransText("MELDUNG")

    ''' <summary>
    ''' Written only after the dialog closes. It keeps the last result until the next display.
    ''' </summary>
    Dim mReturnButton As Integer
    Dim mMsgNr As Integer = 0
    Dim mMsgText As String = ""
    Dim mMsgEinl As String = ""
    Dim mMsgTitel As String = ""
    ''' <summary>
    ''' Index into the form's ImageList1. It is reset to 0 after each display.
    ''' </summary>
    Dim mMIcon As Integer
    Dim mMsgBtm1 As String = ""
    Dim mMsgBtm2 As String = ""
    Dim mMsgBtm3 As String = ""
    Dim mMsgBtm4 As String = ""
    ''' <summary>
    ''' Default and cancel refer to the position among the non-empty button texts, not to the
    ''' Button1..Button4 slot. With Button1 empty and Button2 set, the value 1 means the Button2
    ''' text. A value of 0 means none. mMsgDefault starts at 0 but is reset to 1 after each display.
    ''' </summary>
    Dim mMsgDefault As Integer
    Dim mMsgCancel As Integer
    Dim mMsgSound As String = ""
    Dim mMsgColorStart As Color
    Dim mMsgColorEnd As Color
    Dim mMsgRichtung As Verlauf

    ''' <summary>
    ''' Replacement values for the placeholders [1] to [4] in the title, introduction and message
    ''' text. The setters have already passed them through Einschluss.
    ''' </summary>
    Dim mVar1 As String = ""
    Dim mVar2 As String = ""
    Dim mVar3 As String = ""
    Dim mVar4 As String = ""
#End Region

#Region "Properties"

    Property Color1() As Color
        Get
            Color1 = mMsgColorStart
        End Get
        Set(ByVal value As Color)
            mMsgColorStart = value
        End Set
    End Property

    Property Color2() As Color
        Get
            Color2 = mMsgColorEnd
        End Get
        Set(ByVal value As Color)
            mMsgColorEnd = value
        End Set
    End Property

    Property VerlaufRichtung() As Verlauf
        Get
            VerlaufRichtung = mMsgRichtung
        End Get
        Set(ByVal value As Verlauf)
            mMsgRichtung = value
        End Set
    End Property


    Property CancelButton() As Integer
        Get
            CancelButton = mMsgCancel
        End Get
        Set(ByVal value As Integer)
            mMsgCancel = value
        End Set
    End Property


    Property DefaultButton() As Integer
        Get
            DefaultButton = mMsgDefault
        End Get
        Set(ByVal value As Integer)
            mMsgDefault = value
        End Set
    End Property

    Property Icon() As Integer
        Get
            Icon = mMIcon
        End Get
        Set(ByVal value As Integer)
            mMIcon = value
        End Set
    End Property

    Property MessageNr() As Integer
        Get
            MessageNr = mMsgNr
        End Get
        Set(ByVal value As Integer)
            mMsgNr = value
        End Set
    End Property

    Property MessageText() As String
        Get
            MessageText = mMsgText
        End Get
        Set(ByVal value As String)
            mMsgText = value
        End Set
    End Property

    Property Einleitung() As String
        Get
            Einleitung = mMsgEinl
        End Get
        Set(ByVal value As String)
            mMsgEinl = value
        End Set

    End Property

    Property Titel() As String
        Get
            Titel = mMsgTitel
        End Get
        Set(ByVal value As String)
            mMsgTitel = value
        End Set

    End Property

    Property Button1() As String
        Get
            Button1 = mMsgBtm1
        End Get
        Set(ByVal value As String)
            mMsgBtm1 = value
        End Set
    End Property

    Property Button2() As String
        Get
            Button2 = mMsgBtm2
        End Get
        Set(ByVal value As String)
            mMsgBtm2 = value
        End Set
    End Property

    Property Button3() As String
        Get
            Button3 = mMsgBtm3
        End Get
        Set(ByVal value As String)
            mMsgBtm3 = value
        End Set
    End Property

    Property Button4() As String
        Get
            Button4 = mMsgBtm4
        End Get
        Set(ByVal value As String)
            mMsgBtm4 = value
        End Set
    End Property

    Property Sound() As String
        Get
            Sound = mMsgSound
        End Get
        Set(ByVal value As String)
            mMsgSound = value
        End Set
    End Property

    ''' <summary>
    ''' The same applies to all four Variablele setters: a value starting with "~" loses the tilde
    ''' and the rest goes through Mu.TransText, while any other value is stored unchanged.
    ''' </summary>
    Property Variablele_1() As String
        Get
            Variablele_1 = mVar1
        End Get
        Set(ByVal value As String)
            mVar1 = Einschluss(value)
        End Set
    End Property

    Property Variablele_2() As String
        Get
            Variablele_2 = mVar2
        End Get
        Set(ByVal value As String)
            mVar2 = Einschluss(value)
        End Set
    End Property

    Property Variablele_3() As String
        Get
            Variablele_3 = mVar3
        End Get
        Set(ByVal value As String)
            mVar3 = Einschluss(value)
        End Set
    End Property

    Property Variablele_4() As String
        Get
            Variablele_4 = mVar4
        End Get
        Set(ByVal value As String)
            mVar4 = Einschluss(value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only, because only ZeigeMessage sets it, from the closed form.
    ''' </summary>
    ReadOnly Property ReturnButton() As Integer
        Get
            ReturnButton = mReturnButton
        End Get
    End Property

#End Region

#Region "FunktionenUndSubs"
    ''' <summary>
    ''' Returns 0 when Cnf is Nothing. Any nonzero value makes GetMessage read the column T&lt;n&gt;
    ''' of Multiling instead of only T0.
    ''' </summary>
    Private Function getSprache() As Integer

        If Not IsNothing(Cnf) Then
            getSprache = Cnf.UserSprache
        Else
            getSprache = 0
        End If

    End Function

    ''' <summary>
    ''' Shows whatever the properties or an earlier LadeMsg set up, without loading anything.
    ''' </summary>
    Function Message() As Integer
        ZeigeMessage()
        Message = mReturnButton
    End Function

    ''' <summary>
    ''' For MessageNr &gt; 0 it loads the record and shows it only if a row was found; otherwise it
    ''' returns Nothing, which is 0 for Integer. For MessageNr &lt;= 0 nothing is loaded or shown,
    ''' and the function returns 0 as well.
    ''' </summary>
    Function Message(ByVal MessageNr As Integer) As Integer
        If MessageNr > 0 Then
            mMsgNr = MessageNr

            If GetMessage() Then
                ZeigeMessage()
                Message = mReturnButton
            Else
                Message = Nothing
            End If
        End If
    End Function

    ''' <summary>
    ''' The introduction becomes the fixed text "Allgemeine Information". Button2 to Button4 keep
    ''' any values set through properties since the last display.
    ''' </summary>
    Function Message(ByVal MsgText As String) As Integer
        mMsgText = MsgText
        mMsgEinl = "Allgemeine Information"
        mMsgTitel = mdefaultMessageText
        mMsgBtm1 = mdefaultButtonText
        ZeigeMessage()
        Message = mReturnButton
    End Function

    Function Message(ByVal MsgText As String, ByVal Einleitung As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleitung
        mMsgTitel = mdefaultMessageText
        mMsgBtm1 = mdefaultButtonText
        ZeigeMessage()
        Message = mReturnButton
    End Function

    ''' <summary>
    ''' The caller's title is used as is, including any [n] placeholders, which ZeigeMessage then
    ''' replaces.
    ''' </summary>
    Function Message(ByVal MsgText As String, ByVal Einleitung As String, ByVal Titel As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleitung
        mMsgTitel = Titel
        mMsgBtm1 = mdefaultButtonText
        ZeigeMessage()
        Message = mReturnButton
    End Function

    ''' <summary>
    ''' Sets two buttons; Button3 and Button4 keep whatever was set through properties.
    ''' </summary>
    Function Message(ByVal MsgText As String, ByVal Einleit As String, ByVal Titel As String, ByVal Btm1 As String, ByVal Btm2 As String) As Integer
        mMsgText = MsgText
        mMsgEinl = Einleit
        mMsgTitel = Titel
        mMsgBtm1 = Btm1
        mMsgBtm2 = Btm2
        ZeigeMessage()
        Message = mReturnButton
    End Function

    ''' <summary>
    ''' Loads a record without showing it. The caller can then set Variablele values or change
    ''' properties before calling Message(). Returns True when a row exists.
    ''' </summary>
    Public Function LadeMsg(ByVal MessageNr As Integer) As Boolean
        mMsgNr = MessageNr
        LadeMsg = GetMessage()
    End Function

    ''' <summary>
    ''' Builds the form from the fields, shows it modally, keeps the result, then clears the fields
    ''' so the next message starts fresh.
    ''' </summary>
    Private Sub ZeigeMessage()
        Dim msg As New FrmMessage
        ' Layout is suspended so that the many size and position changes below are applied
        ' together at ResumeLayout.
        msg.SuspendLayout()

        ' Gap in pixels before, between and after the buttons.
        Dim DefaultSize As Integer = 5

        ' Placeholders are replaced one number at a time across all three texts. So a [2] inside
        ' the value inserted for [1] is itself replaced in the next step.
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

        Dim Gesamtbreite As Integer
        Dim Abstand As Integer

        Dim NewWidth As Integer
        Dim NowLeft As Integer

        With msg
            .Text = mMsgTitel
            .Einleitung.Text = mMsgEinl
            .Meldung.Text = mMsgText
            .Verlauf = mMsgRichtung
            .Color1 = mMsgColorStart
            .Color2 = mMsgColorEnd
            ' mMIcon must be a valid index into the form's ImageList1.
            .PictureBox1.Image = .ImageList1.Images(mMIcon)

        End With

        ' Index 0 stays unused, so the button texts sit at 1..n and match the loop counter.
        ' Example: Button1 "Ja", Button3 "Nein" gives {"", "&Ja", "&Nein"} and Buttons = 2, and
        ' they are shown on form buttons 1 and 2.
        Dim sButton(0) As String
        Dim aktWert As Integer
        Dim Buttons As Integer
        Dim DefaultFontSize As Integer
        Dim i As Integer
        If mMsgBtm1.Length > 0 Then
            aktWert = sButton.GetUpperBound(0) + 1
            ReDim Preserve sButton(aktWert)
            ' The "&" prefix makes the first character the Alt-key mnemonic in Windows Forms. It
            ' also counts toward the width formula below.
            sButton(aktWert) = "&" & mMsgBtm1
        End If
        If mMsgBtm2.Length > 0 Then
            aktWert = sButton.GetUpperBound(0) + 1
            ReDim Preserve sButton(aktWert)
            sButton(aktWert) = "&" & mMsgBtm2
        End If
        If mMsgBtm3.Length > 0 Then
            aktWert = sButton.GetUpperBound(0) + 1
            ReDim Preserve sButton(aktWert)
            sButton(aktWert) = "&" & mMsgBtm3
        End If
        If mMsgBtm4.Length > 0 Then
            aktWert = sButton.GetUpperBound(0) + 1
            ReDim Preserve sButton(aktWert)
            sButton(aktWert) = "&" & mMsgBtm4
        End If
        Buttons = sButton.GetUpperBound(0)
        ' CInt rounds the point size, for example 8.25 gives 8.
        DefaultFontSize = CInt(msg.Button1.Font.SizeInPoints)
        For i = 1 To Buttons
            Select Case i
                Case 1
                    With msg.Button1
                        .Text = sButton(i)
                        ' The width is the font size times (characters + 2). Example: "&Ja" at
                        ' size 8 gives 8 * 5 = 40 px.
                        .Width = DefaultFontSize * (.Text.Length + 2)
                        Gesamtbreite = Gesamtbreite + .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    ' The matching button becomes the form's AcceptButton (Enter). TabIndex 0 puts
                    ' it first in the tab order.
                    If mMsgDefault > 0 And mMsgDefault = i Then
                        msg.AcceptButton = msg.Button1
                        msg.Button1.TabIndex = 0
                    End If
                    ' The matching button becomes the CancelButton, which Esc triggers.
                    If mMsgCancel > 0 And mMsgCancel = i Then
                        msg.CancelButton = msg.Button1
                    End If
                Case 2
                    With msg.Button2
                        .Text = sButton(i)
                        .Width = DefaultFontSize * (.Text.Length + 2)
                        Gesamtbreite = Gesamtbreite + .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = i Then
                        msg.AcceptButton = msg.Button2
                        msg.Button2.TabIndex = 0
                    End If
                    If mMsgCancel > 0 And mMsgCancel = i Then
                        msg.CancelButton = msg.Button2
                    End If
                Case 3
                    With msg.Button3
                        .Text = sButton(i)
                        .Width = DefaultFontSize * (.Text.Length + 2)
                        Gesamtbreite = Gesamtbreite + .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = i Then
                        msg.AcceptButton = msg.Button3
                        msg.Button3.TabIndex = 0
                    End If
                    If mMsgCancel > 0 And mMsgCancel = i Then
                        msg.CancelButton = msg.Button3
                    End If
                Case 4
                    With msg.Button4
                        .Text = sButton(i)
                        .Width = DefaultFontSize * (.Text.Length + 2)
                        Gesamtbreite = Gesamtbreite + .Width
                        .Visible = True
                        .Tag = i.ToString
                    End With
                    If mMsgDefault > 0 And mMsgDefault = i Then
                        msg.AcceptButton = msg.Button4
                        msg.Button4.TabIndex = 0
                    End If
                    If mMsgCancel > 0 And mMsgCancel = i Then
                        msg.CancelButton = msg.Button4
                    End If
            End Select
        Next

        ' Adds one gap per button plus one more. Example: buttons of 40 and 56 px give 96 + 3 * 5
        ' = 111.
        Gesamtbreite = Gesamtbreite + ((Buttons + 1) * DefaultSize)
        With msg
            ' The form is widened to fit the buttons but never narrowed.
            If Gesamtbreite > .ClientSize.Width Then
                Dim neueGroesse As Size
                neueGroesse.Width = Gesamtbreite
                neueGroesse.Height = msg.ClientSize.Height
                .ClientSize = neueGroesse
            End If

            ' Half of the unused width, using integer division. Example: a client width of 300
            ' gives (300 - 111) \ 2 = 94.
            Abstand = (.ClientSize.Width - Gesamtbreite) \ 2

            For i = 1 To Buttons
                Select Case i
                    Case 1
                        ' The first button starts one gap after the margin. In the example it sits
                        ' at 99, and NowLeft becomes 99 + 40 + 5 = 144 for the second button.
                        .Button1.Left = Abstand + DefaultSize
                        NowLeft = Abstand + DefaultSize + .Button1.Width + DefaultSize
                    Case 2
                        .Button2.Left = NowLeft
                        NowLeft = NowLeft + .Button2.Width + DefaultSize
                    Case 3
                        .Button3.Left = NowLeft
                        NowLeft = NowLeft + .Button3.Width + DefaultSize
                    Case 4
                        ' The last possible button does not need NowLeft updated.
                        .Button4.Left = NowLeft
                End Select
            Next i
        End With
        msg.ResumeLayout()
        ' Blocks until the user closes the form.
        msg.ShowDialog()


        ' The result is read before Close and Dispose, while the form object can still be used.
        mReturnButton = msg.ReturnButton
        msg.Close()

        ' initialisieren
        mMsgNr = 0
        ' Clearing here means the next Message call does not reuse this text, these buttons or
        ' these placeholders. mMsgDefault becomes 1, so the first visible button is the accept
        ' button unless changed. Colours and mReturnButton are left as they are.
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
        ' Releases the form's resources once its result has been copied.
        If Not msg Is Nothing Then msg.Dispose()
    End Sub

    ''' <summary>
    ''' Example: "~Speichern" becomes Mu.TransText("Speichern"). "Speichern" and "" are returned
    ''' unchanged.
    ''' </summary>
    Private Function Einschluss(ByVal EText As String) As String
        Dim Eins As String

        Eins = EText

        If EText.Length > 0 Then
            If EText.Substring(0, 1) = "~" Then
                Eins = EText.Substring(1)
                Eins = Mu.TransText(Eins)
            End If
        End If
        Einschluss = Eins

    End Function

    ''' <summary>
    ''' Returns True when at least one Message row matches mMsgNr; with several rows the last one
    ''' wins. With no row, every text ID stays 0, so the lookups below clear the texts. In the
    ''' multilanguage branch the message text becomes "Kein Meldetext gefunden".
    ''' </summary>
    Private Function GetMessage() As Boolean
        GetMessage = False
        Dim MTextID, ETextID, TTextID, B1TextID, B2TextID, B3TextID, B4TextID As Integer

        Dim Reader As OleDb.OleDbDataReader
        Dim SQL As String
        SQL = "SELECT MTextID, ETextID, TTextID, " & _
              "B1TextID, B2TextID, B3TextID, B4TextID, " & _
            "DefaultButton, CancelButton, Icon, Sound, ColorStart, ColorEnd, " & _
            "Richtung FROM  Message WHERE Message_ID = " & mMsgNr.ToString & ";"

        ' The column order of the SELECT must match the indexes 0 to 13 read below.
        Reader = ConSys.ReaderRead(SQL)
        Do While Reader.Read
            GetMessage = True
            MTextID = ClsFuncLib.GetInt(0, Reader)
            ETextID = ClsFuncLib.GetInt(1, Reader)
            TTextID = ClsFuncLib.GetInt(2, Reader)
            B1TextID = ClsFuncLib.GetInt(3, Reader)
            B2TextID = ClsFuncLib.GetInt(4, Reader)
            B3TextID = ClsFuncLib.GetInt(5, Reader)
            B4TextID = ClsFuncLib.GetInt(6, Reader)
            mMsgDefault = ClsFuncLib.GetInt(7, Reader)
            mMsgCancel = ClsFuncLib.GetInt(8, Reader)
            mMIcon = ClsFuncLib.GetInt(9, Reader)
            mMsgSound = ClsFuncLib.GetString(10, Reader)
            ' The colours are stored as packed ARGB integers and unpacked by Color.FromArgb.
            mMsgColorStart = Color.FromArgb(ClsFuncLib.GetInt(11, Reader))
            mMsgColorEnd = Color.FromArgb(ClsFuncLib.GetInt(12, Reader))
            ' The integer is converted implicitly to Verlauf.
            mMsgRichtung = ClsFuncLib.GetInt(13, Reader)
        Loop
        ConSys.ReaderClos(Reader)
        ' multilanguage
        If getSprache() <> 0 Then
            ' The column name is built from the language number, for example 2 gives "T2". Column
            ' T0 is read too, as the fallback.
            Dim Sprache As String = "T" & getSprache()
            Dim SelectText As String = "SELECT T0, " & Sprache & " FROM Multiling WHERE Text_ID = "
            If MTextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & MTextID & ";")
                Do While Reader.Read
                    ' When the language column is empty, the T0 text is used instead. If the ID
                    ' has no Multiling row, the field keeps its previous value.
                    mMsgText = ClsFuncLib.GetString(1, Reader)
                    If mMsgText.Length = 0 Then mMsgText = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                ' Only this branch supplies fallback text for a missing message-text ID; the
                ' single-language branch sets an empty string.
                mMsgText = "Kein Meldetext gefunden"
            End If
            If TTextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & TTextID & ";")
                Do While Reader.Read
                    mMsgTitel = ClsFuncLib.GetString(1, Reader)
                    If mMsgTitel.Length = 0 Then mMsgTitel = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                mMsgTitel = ""
            End If
            If ETextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & ETextID & ";")
                Do While Reader.Read
                    mMsgEinl = ClsFuncLib.GetString(1, Reader)
                    If mMsgEinl.Length = 0 Then mMsgEinl = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                mMsgEinl = ""
            End If


            If B1TextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & B1TextID & ";")
                Do While Reader.Read
                    mMsgBtm1 = ClsFuncLib.GetString(1, Reader)
                    If mMsgBtm1.Length = 0 Then mMsgBtm1 = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                mMsgBtm1 = ""
            End If
            If B2TextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & B2TextID & ";")
                Do While Reader.Read
                    mMsgBtm2 = ClsFuncLib.GetString(1, Reader)
                    If mMsgBtm2.Length = 0 Then mMsgBtm2 = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                mMsgBtm2 = ""
            End If
            If B3TextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & B3TextID & ";")
                Do While Reader.Read
                    mMsgBtm3 = ClsFuncLib.GetString(1, Reader)
                    If mMsgBtm3.Length = 0 Then mMsgBtm3 = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                mMsgBtm3 = ""
            End If
            If B4TextID > 0 Then
                Reader = ConSys.ReaderRead(SelectText & B4TextID & ";")
                Do While Reader.Read
                    mMsgBtm4 = ClsFuncLib.GetString(1, Reader)
                    If mMsgBtm4.Length = 0 Then mMsgBtm4 = ClsFuncLib.GetString(0, Reader)
                Loop
                ConSys.ReaderClos(Reader)
            Else
                mMsgBtm4 = ""
            End If


        Else 'ohne mehrsprachig
            ' With language 0, each text comes from T0 alone through one ExecuteSCString call per
            ' ID.
            Dim SelectText As String = "SELECT T0 FROM Multiling WHERE Text_ID = "
            With ConSys
                If MTextID > 0 Then
                    mMsgText = .ExecuteSCString(SelectText & MTextID & ";")
                Else
                    mMsgText = ""
                End If
                If TTextID > 0 Then
                    mMsgTitel = .ExecuteSCString(SelectText & TTextID & ";")
                Else
                    mMsgTitel = ""
                End If
                If ETextID > 0 Then
                    mMsgEinl = .ExecuteSCString(SelectText & ETextID & ";")
                Else
                    mMsgEinl = ""
                End If
                If B1TextID > 0 Then
                    mMsgBtm1 = .ExecuteSCString(SelectText & B1TextID & ";")
                Else
                    mMsgBtm1 = ""
                End If
                If B2TextID > 0 Then
                    mMsgBtm2 = .ExecuteSCString(SelectText & B2TextID & ";")
                Else
                    mMsgBtm2 = ""
                End If
                If B3TextID > 0 Then
                    mMsgBtm3 = .ExecuteSCString(SelectText & B3TextID & ";")
                Else
                    mMsgBtm3 = ""
                End If
                If B4TextID > 0 Then
                    mMsgBtm4 = .ExecuteSCString(SelectText & B4TextID & ";")
                Else
                    mMsgBtm4 = ""
                End If
            End With
        End If
    End Function

#End Region
End Class
