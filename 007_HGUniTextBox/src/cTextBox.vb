' A TextBox that filters characters against two lists and can capitalise the first typed letter.
' Typed keys go through the KeyPress handler and assigned text goes through the overridden Text
' setter. Both ask ForbiddenLettersTest, so typed and assigned text obey the same rule.
' Capitalisation runs in the TextChanged handler, only on the first text change of the instance,
' which iFirstLetterGesetzt records.
Imports System.ComponentModel
Public Class cTextBox : Inherits TextBox

#Region "Variable"
    Private mFirstLetterUP As Boolean = False
    Private mForbiddenLetters As String = ""
    Private mValidletters As String = ""
    ''' <summary>
    ''' Set by the first TextChanged event whatever the text then is. A first change that yields
    ''' more than one character, such as a paste, therefore skips capitalisation for good.
    ''' </summary>
    Private iFirstLetterGesetzt As Boolean = False 'Wird beim ersten Mal eingeschaltet
#End Region

#Region "Perameter"

    <Description("Lässt bei der Eingabe nur die angegebenen Zeichen zu.")> _
    Public Property Validletters() As String
        Get
            Return mValidletters
        End Get
        Set(ByVal Value As String)
            mValidletters = Value
        End Set
    End Property

    <Description("Die angegebenen Zeichen werden nicht zugelassen.")> _
    Public Property ForbiddenLetters() As String
        Get
            Return mForbiddenLetters
        End Get
        Set(ByVal Value As String)
            mForbiddenLetters = Value
        End Set
    End Property

    <Description("Der erste Buchstabe, wird bei der ersten Eingabe, als Großbuchstabe dargestellt.")> _
    Public Property FirstLetterUP() As Boolean
        Get
            Return mFirstLetterUP
        End Get
        Set(ByVal Value As Boolean)
            mFirstLetterUP = Value
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            Dim iChar As Char
            Dim iString As String = Value
            Dim lIndex As Integer
            ' Each rejected character is removed together with all its occurrences. With
            ' ForbiddenLetters "x", assigning "axbx" stores "ab". Meeting the same rejected
            ' character again later in the loop changes nothing.
            For lIndex = 0 To Value.Length - 1 ' 1) Sting durchsuchen
                iChar = Value.Chars(lIndex)
                If ForbiddenLettersTest(iChar) Then
                    iString = iString.Replace(iChar, "")
                End If
            Next
            MyBase.Text = iString
        End Set
    End Property
#End Region

#Region "Werte test"
    Private Sub cTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        ' Handled = True swallows the key. Control keys such as Backspace are judged by the same
        ' lists as any other character.
        e.Handled = ForbiddenLettersTest(e.KeyChar)
    End Sub

    Private Sub cTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        ' Writing MyBase.Text below raises TextChanged again. The Static flag, kept per instance,
        ' makes that nested call return at once.
        Static LOCK As Boolean
        If LOCK Then Exit Sub
        LOCK = True
        If Not iFirstLetterGesetzt Then
            If FirstLetterUP And Me.TextLength = 1 Then ' 2) Den ersten Buchstaben umwandeln
                ' With one character the whole text is that letter, so ToUpper changes only it.
                ' The caret is then placed after it so typing continues behind the letter.
                MyBase.Text = MyBase.Text.ToUpper
                Me.SelectionStart = 1
            End If
            iFirstLetterGesetzt = True
        End If
        LOCK = False

    End Sub

    ''' <summary>
    ''' Returns True when the character must be rejected: when it appears in ForbiddenLetters, or
    ''' when Validletters is non-empty and lacks it. An empty list imposes no rule, so with both
    ''' lists empty every character passes. A character listed in both is rejected.
    ''' </summary>
    Private Function ForbiddenLettersTest(ByVal e As Char) As Boolean
        Dim iRet As Boolean = False
        If mForbiddenLetters.Length > 0 Then
            If mForbiddenLetters.IndexOf(e) > -1 Then iRet = True
        End If
        If mValidletters.Length > 0 Then
            If mValidletters.IndexOf(e) < 0 Then iRet = True
        End If

        Return iRet
    End Function

#End Region
End Class
