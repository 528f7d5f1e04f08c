' A TextBox that holds one date or time value in mValue, with DateTime.MinValue standing for an
' empty box. The Text and Value setters, leaving focus and validation all end in GeneraltestDate.
' It reparses the shown text, clamps dates to MinValue..MaxValue when a range is set, raises
' ValueError on a clamp and rewrites the text in the chosen DateFormat. On entering the box the
' text is shortened for editing, and key presses are limited to characters that can occur in a
' date or time of the current culture. DatumsFormat decides whether the box works as a time box
' (iTime), and in that mode range checks are off.
Imports System.ComponentModel
Imports System.Globalization
Public Class cTextBoxDateTime : Inherits TextBox

    Private mValue As DateTime
    Private mDateFormat As DateFormat = DateFormat.ShortDate
    ''' <summary>
    ''' DateTime.MinValue for either bound means no bound. The range test only runs when both bounds
    ''' differ from it.
    ''' </summary>
    Private mMaxValue As DateTime = DateTime.MinValue
    Private mMinValue As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Set only by the MaxValue setter, so assigning MinValue alone never enables the range test.
    ''' </summary>
    Private iValueTest As Boolean
    Private iTime As Boolean = False
    Private iTextString As String

    <Description("Bestimmt das Darstellungsformat des Datums oder der Zeit.")> _
    Public Property DatumsFormat() As DateFormat
        Get
            Return mDateFormat
        End Get
        Set(ByVal Value As DateFormat)
            mDateFormat = Value
            ' Time formats clear both bounds, because GeneraltestDate never range-checks times.
            If mDateFormat = DateFormat.LongTime Or mDateFormat = DateFormat.ShortTime Then
                iTime = True
                mMaxValue = DateTime.MinValue
                mMinValue = DateTime.MinValue
            Else
                iTime = False
            End If
        End Set
    End Property

    <Description("Bestimmt ob der Wertbereich getestet wird. Der Test wird nur durchgeführt wenn MaxValue <> DateTime.MinValue ist.")> _
    Public Property MaxValue() As DateTime
        Get
            Return mMaxValue
        End Get
        Set(ByVal Value As DateTime)
            mMaxValue = Value
            If mMaxValue = DateTime.MinValue Then
                iValueTest = False
            Else
                iValueTest = True
            End If
        End Set
    End Property

    <Description("Gibt den unteren Wertbereich an. Der Test wird nur durchgeführt wenn MaxValue <> DateTime.MinValue ist.")> _
    Public Property MinValue() As DateTime
        Get
            Return mMinValue
        End Get
        Set(ByVal Value As DateTime)
            mMinValue = Value
        End Set
    End Property

    <Description("Gibt den Wert als Datum zurück.")> _
    Public Property Value() As DateTime
        Get
            ' The getter reparses first, so the result follows what is currently shown, including
            ' manual edits not yet validated.
            GeneraltestDate()
            Return mValue
        End Get
        Set(ByVal Value As DateTime)
            ' Assigning DateTime.MinValue empties the box.
            If Value = DateTime.MinValue Then
                MyBase.Text = ""
            Else
                MyBase.Text = FormatDateTime(Value, mDateFormat)
            End If
            GeneraltestDate()
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        TextAlign = HorizontalAlignment.Center
        MyBase.Text = ""
        With Me
            ' Allowed keys are space, digits, the culture's time and date separators and the
            ' letters of its AM/PM designators. All are upper case so the KeyPress check can
            ' compare without regard to case.
            .iTextString = (" 0123456789" & _
            DateTimeFormatInfo.CurrentInfo.TimeSeparator & _
            DateTimeFormatInfo.CurrentInfo.DateSeparator & _
            DateTimeFormatInfo.CurrentInfo.AMDesignator & _
            DateTimeFormatInfo.CurrentInfo.PMDesignator).ToUpper
        End With
    End Sub

    Private Sub cTextBoxDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If MyBase.Text.Length > 0 Then
            ' A two-character time entry is taken as whole hours before parsing, e.g. "14" becomes
            ' "14:00" when ":" is the separator.
            If iTime And MyBase.Text.Length = 2 Then MyBase.Text = MyBase.Text & DateTimeFormatInfo.CurrentInfo.TimeSeparator & "00"
            GeneraltestDate()
        Else
            ' An empty box clears the stored value as well.
            mValue = DateTime.MinValue
            MyBase.Text = ""
        End If
    End Sub

    Private Sub cTextBoxDate_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Shows the short form while editing when it holds the whole value. Text that is not a date is cleared.
        If IsDate(MyBase.Text) Then
            If iTime Then
                If CDate(MyBase.Text).Second = 0 Then MyBase.Text = FormatDateTime(CDate(MyBase.Text), DateFormat.ShortTime)
            Else
                If CDate(MyBase.Text).TimeOfDay = TimeSpan.Zero Then MyBase.Text = FormatDateTime(CDate(MyBase.Text), DateFormat.ShortDate)
            End If
        Else
            MyBase.Text = ""
        End If
    End Sub

    Private Sub cTextBoxDate_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        GeneraltestDate()
    End Sub

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            If IsDate(Value) Then
                mValue = CDate(Value)
                ' Outside time mode, a parsed DateTime.MinValue is treated as no value and shown
                ' empty.
                If mValue = DateTime.MinValue And Not iTime Then
                    MyBase.Text = ""
                Else
                    MyBase.Text = FormatDateTime(mValue, mDateFormat)
                End If
            Else
                MyBase.Text = ""
            End If
            GeneraltestDate()
        End Set
    End Property

    Private Sub cTextBoxDateTime_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If Not Char.IsControl(e.KeyChar) Then
            ' Control characters always pass. Other keys must occur in iTextString, compared in
            ' upper case.
            If iTextString.IndexOf(CStr(e.KeyChar).ToUpper) < 0 Then
                e.Handled = True
            End If
        End If
    End Sub

#Region "Test"
    Private Sub GeneraltestDate()
        ' The Static guard, kept per instance, stops nested runs, e.g. a ValueError handler
        ' reading Value, which calls this method again. The nested call returns at once with
        ' mValue as it stands.
        Static iStop As Boolean
        If iStop Then Exit Sub
        iStop = True
        Dim mS As String = MyBase.Text
        If IsDate(mS) Then
            mValue = CDate(mS)
            If iValueTest And Not iTime Then
                If Not mMaxValue = DateTime.MinValue And Not mMinValue = DateTime.MinValue Then
                    Dim iStatus As Integer = 10
                    ' Example with MinValue 1 Jan and MaxValue 31 Dec of one year: a date in the
                    ' next year gives status 1 and becomes 31 Dec. A date before 1 Jan gives -1
                    ' and becomes 1 Jan. Inside the range the status stays 10 and no event is
                    ' raised.
                    If mValue > mMaxValue Then
                        iStatus = 1
                        mValue = mMaxValue
                    End If
                    If mValue < mMinValue Then
                        iStatus = -1
                        mValue = mMinValue
                    End If
                    If Not iStatus = 10 Then
                        mS = ""
                        RaiseEvent ValueError(Me, iStatus)
                    End If
                End If
            ElseIf iTime Then
                ' A time of 00:00 parses to DateTime.MinValue, which means no value, so midnight
                ' is kept as 00:00 of the following day.
                If mValue = DateTime.MinValue Then mValue = mValue.AddDays(1)
            End If
        Else
            mValue = DateTime.MinValue
            mS = ""
        End If

        ' The text is always rebuilt from mValue, so the user sees the clamped value, formatted by
        ' DatumsFormat.
        If Not mValue = DateTime.MinValue Then
            MyBase.Text = FormatDateTime(mValue, mDateFormat)
        Else
            MyBase.Text = ""
        End If
        iStop = False
    End Sub
#End Region

#Region "Ereignisse"
    ''' <summary>
    ''' Wird bei der Wertzuweisung der Textbox und bei der Validierung ausgelöst, wenn eine Ungültiger Wert eingegeben wurde.
    ''' </summary>
    ''' <param name="Sender">Das sendende Object.</param>
    ''' <param name="Status">Zeigt an ob der eingegebene Wert größer (1) oder kleinder als der einegegegeben Wert ist. [A|K]</param>
    ''' <remarks>Der Wert wird mit dem MinValue oder MaxValue überschrieben. Wenn MaxValue oder MinValue auf DateTime.MinValue eingestellt sind, wird der geprüt Wert nicht geändert.</remarks>
    ''' <history>
    ''' 11.12
    ''' </history>
    Public Event ValueError(Sender As cTextBoxDateTime, Status As Integer)
#End Region

End Class
