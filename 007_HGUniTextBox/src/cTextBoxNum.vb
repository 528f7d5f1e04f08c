' A right-aligned TextBox for numbers that keeps the parsed value in mValue as a Double and shows
' it formatted while the box is not focused. Typed keys and assigned text are filtered by
' TestDigit. GeneralTestValue parses the text, clamps it to the range when MaxValue is not zero
' and raises ValueError, while FormatTest applies TextFormat. Leaving the box runs both, entering
' it runs FormatierungAufheben to show the plain number for editing, and LostFocusCancle switches
' that pair off. ValueDec and ValueInt both read and write the same Double.
Imports System.ComponentModel
Public Class cTextBoxNum : Inherits TextBox

    Private mValue As Double = 0
    Private mTextFormat As String = ""
    Private mDigitOnly As Boolean = False
    ''' <summary>
    ''' 0 means no range. MinValue is only used once MaxValue is non-zero, and it then defaults to
    ''' 0, so with MaxValue 50 set alone an entry of -5 becomes 0.
    ''' </summary>
    Private mMaxValue As Double = 0
    Private mMinValue As Double = 0

    Private mLostFokusCancle As Boolean = False
    ''' <summary>
    ''' Follows MaxValue only; assigning MinValue does not change it.
    ''' </summary>
    Private iValueTest As Boolean

    Public Sub New()
        MyBase.New()
        Me.TextAlign = HorizontalAlignment.Right
        MyBase.Text = ""
    End Sub

#Region "Eigenschaften"
    <Description("Bestimmt ob der Wertbereich getestet wird. Der Test wird nur durchgeführt wenn MaxValue <> 0 ist.")> _
    Public Property MaxValue() As Double
        Get
            Return mMaxValue
        End Get
        Set(ByVal Value As Double)
            mMaxValue = Value
            If mMaxValue = 0 Then
                iValueTest = False
            Else
                iValueTest = True
            End If
        End Set
    End Property

    <Description("Gibt den unteren Wertbereich an. Der Test wird nur durchgeführt wenn MaxValue <> 0 ist.")> _
    Public Property MinValue() As Double
        Get
            Return mMinValue
        End Get
        Set(ByVal Value As Double)
            mMinValue = Value
        End Set
    End Property

    <Description("Bestimmt ob nur Zahlen ohne Decimalzeichen zugelassen werden.")> _
    Public Property DigitOnly() As Boolean
        Get
            Return mDigitOnly
        End Get
        Set(ByVal Value As Boolean)
            mDigitOnly = Value
        End Set
    End Property

    <Description("Enthällt einen Formatierungsstring. Z.B Currency oder 0##")> _
    Public Property TextFormat() As String
        Get
            Return mTextFormat
        End Get
        Set(ByVal Value As String)
            mTextFormat = Value
        End Set
    End Property

    <Description("Gibt den Wert als Decimal zurück oder weist den Wert zu.")> _
    Public Property ValueDec() As Decimal
        Get
            GeneralTestValue()
            Return mValue
        End Get
        Set(ByVal Value As Decimal)
            ' The text is set first so that the range test and the formatting below work on the
            ' new figure.
            mValue = Value
            MyBase.Text = mValue.ToString
            GeneralTestValue()
            FormatTest()
        End Set
    End Property

    <Description("Gibt den Wert als Integer zurück oder weist den Wert zu.")> _
    Public Property ValueInt() As Integer
        Get
            GeneralTestValue()
            ' The Double is converted to Integer on return, so any fraction is rounded away.
            Return mValue
        End Get
        Set(ByVal Value As Integer)
            mValue = Value
            MyBase.Text = mValue.ToString
            GeneralTestValue()
            FormatTest()
        End Set
    End Property

    <Description("Verhindert die Formatierung bei LostFocus. ")> _
    Public Property LostFocusCancle() As Boolean
        Get
            Return mLostFokusCancle
        End Get
        Set(ByVal Value As Boolean)
            mLostFokusCancle = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Public so a caller can apply the checks and formatting of leaving the box without a focus
    ''' change, e.g. when LostFocusCancle is set.
    ''' </summary>
    Public Sub LostFocusSimulation()
        GeneralTestValue()
        FormatTest()
    End Sub

#Region "Test"

    Private Sub cTextBoxNum_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        e.Handled = TestDigit(e.KeyChar)
    End Sub

    Private Sub cTextBoxNum_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If mLostFokusCancle = False Then
            LostFocusSimulation()
        End If
    End Sub

    Private Sub cTextBoxNum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        If mLostFokusCancle = False Then
            FormatierungAufheben()
        Else
            ' With formatting off, the text is left alone and only the caret is moved to its end.
            Me.SelectionStart = Me.TextLength
        End If
    End Sub

    ''' <summary>
    ''' Undoes TextFormat for editing: the shown text is reparsed and shown again as the plain
    ''' ToString of the number. Text that does not parse clears the box and sets the value to 0.
    ''' </summary>
    Public Sub FormatierungAufheben()
        Dim iText As String = MyBase.Text
        If IsNumeric(iText) Then
            mValue = CDbl(iText)
            MyBase.Text = mValue.ToString
        Else
            MyBase.Text = ""
            mValue = 0
        End If
    End Sub

    Private Sub cTextBoxNum_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        GeneralTestValue()
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            Dim iChar As Char
            Dim iString As String = Value
            Dim lIndex As Integer
            ' Every character TestDigit rejects is removed, all its occurrences at once. Without
            ' DigitOnly, "1 234" becomes "1234".
            For lIndex = 0 To Value.Length - 1
                iChar = Value.Chars(lIndex)
                If TestDigit(iChar) Then
                    iString = iString.Replace(iChar, "")
                End If
            Next
            MyBase.Text = iString
            GeneralTestValue()
        End Set
    End Property

    ''' <summary>
    ''' Reparses the text rather than using mValue, then writes it through the VB Format function
    ''' when TextFormat is set. An empty or non-numeric text leaves an empty box and a value of 0.
    ''' </summary>
    Private Sub FormatTest()
        Dim iString As String = MyBase.Text
        If iString.Length > 0 Then
            If IsNumeric(iString) Then
                mValue = CDbl(iString)
                If mTextFormat.Length > 0 Then
                    iString = Format(mValue, mTextFormat)
                Else
                    iString = mValue.ToString.ToString
                End If
            Else
                iString = ""
                mValue = 0
            End If
        Else
            mValue = 0
            iString = ""
        End If
        MyBase.Text = iString
    End Sub

    Private Sub GeneralTestValue()
        Dim iStatus As Integer
        Static iStop As Boolean ' Die prozedur löust sich selbst aus. Durch das VAlidieretn. Um unendliche verschachtelung zu verhindern
        If iStop Then Exit Sub
        iStop = True
        Dim iString As String = MyBase.Text
        iStatus = 10
        ' With a range set, a number above MaxValue gives status 1 and mValue = MaxValue, and one
        ' below MinValue gives -1 and mValue = MinValue. Text that is not numeric, empty text
        ' included, gives status 0 and a value of 0. Example with 10..100: "150" raises
        ' ValueError(Me, 1) and mValue becomes 100.
        If iValueTest Then

            If IsNumeric(iString) Then
                mValue = CDbl(iString)
                If mValue > mMaxValue Then
                    iStatus = 1
                    mValue = mMaxValue
                End If
                If mValue < mMinValue Then
                    iStatus = -1
                    mValue = mMinValue
                End If
            Else
                iStatus = 0
                mValue = 0
            End If

            If Not iStatus = 10 Then RaiseEvent ValueError(Me, iStatus)
        ElseIf iString.Length > 0 Then
            If IsNumeric(iString) Then
                mValue = CDbl(iString)
            Else
                iStatus = 0
                iString = ""
                mValue = 0
                RaiseEvent ValueError(Me, iStatus)
            End If
        Else
            mValue = 0
        End If
        ' Only the case with no range and non-numeric text changes the text here; in every other
        ' case it is written back as read.
        MyBase.Text = iString
        iStop = False
    End Sub

    ''' <summary>
    ''' Returns True when the character must be rejected. With DigitOnly, only digits and control
    ''' keys pass. Otherwise letters, separators and white space are rejected, while signs, decimal
    ''' marks and other punctuation pass.
    ''' </summary>
    Private Function TestDigit(ByVal e As Char) As Boolean
        Dim iret As Boolean = False
        If mDigitOnly Then
            If Not (Char.IsDigit(e) Or Char.IsControl(e)) Then
                iret = True
            End If
        Else
            If (Char.IsLetter(e) Or Char.IsSeparator(e) Or Char.IsWhiteSpace(e)) Then
                iret = True
            End If
        End If
        Return iret
    End Function
#End Region

#Region "Ereignisse"
    ''' <summary>
    ''' Wird bei der Wertzuweisung der Textbox und bei der Validierung ausgelöst, wenn eine Ungültiger Wert eingegeben wurde.
    ''' </summary>
    ''' <param name="Sender">Das senedende Object.</param>
    ''' <param name="Status">Zeigt an ob es ein fehler ("0") oder ob der eingegebene Wert größer (1) oder kleinder als der einegegegeben Wert ist. [F|A|K]</param>
    ''' <remarks>Der Wert wird mit dem MinValue oder MaxValue überschrieben (nur bei Wertbereichsfehler).</remarks>
    ''' <history>
    ''' 17.01.11
    ''' </history>
    Public Event ValueError(Sender As cTextBoxNum, Status As Integer)
#End Region
End Class
