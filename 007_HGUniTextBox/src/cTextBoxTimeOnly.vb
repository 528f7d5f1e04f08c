' A centred TextBox for a time of day with no stored value field: the text itself is the value,
' and Value parses it on each read. Key presses are limited to time characters of the current
' culture, and the text is upper-cased on every change so the AM/PM designators match.
' ZeitStringOK completes the text and normalises it to the short time pattern. That runs on each
' change made while the box is not focused, and on Validating, where text that is not a time is
' cleared, focus is held and ValueError is raised. TestStop marks the key and validation handlers
' so that TextChanged skips the normalisation while they run.
Imports System.ComponentModel
Imports System.Globalization
Public Class cTextBoxTimeOnly : Inherits TextBox

    Private TestStop As Boolean
    Private mFormatDummy As String ' Speichert das Format während die Fokus Formatierung ausgeschaltet ist.
    Private mTimeSeparator As String
    Private mShortTimePattern As String
    Private mLongTimePattern As String
    Private mVormittagZeichen As String
    Private mNachmittagZeichen As String
    Private mTestString As String

    Public Sub New()
        MyBase.New()
        TextAlign = HorizontalAlignment.Center
        MyBase.Text = ""

        mTimeSeparator = DateTimeFormatInfo.CurrentInfo.TimeSeparator
        mShortTimePattern = DateTimeFormatInfo.CurrentInfo.ShortTimePattern
        mLongTimePattern = DateTimeFormatInfo.CurrentInfo.LongTimePattern
        mVormittagZeichen = DateTimeFormatInfo.CurrentInfo.AMDesignator
        mNachmittagZeichen = DateTimeFormatInfo.CurrentInfo.PMDesignator
        With Me
            ' Backspace is listed because this filter does not exempt control characters. The
            ' designators add their letters, and everything is upper case to match the upper-cased
            ' key.
            .mTestString = " 0123456789" & mTimeSeparator & vbBack & mVormittagZeichen & "" & mNachmittagZeichen
        End With
        mTestString = mTestString.ToUpper
    End Sub

    Private Sub cTextBoxTime_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        TestStop = True
        ' Keys not found in mTestString are swallowed.
        If mTestString.IndexOf(e.KeyChar.ToString.ToUpper) > -1 Then

        Else
            e.Handled = True
        End If
        TestStop = False
    End Sub

    Private Sub mTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.TextChanged
        Static iLock As Boolean
        If iLock Then Exit Sub
        iLock = True
        'Zeichentausch bei der Eingabe
        '###########################################
        If mVormittagZeichen <> "" Then ' Vormittag / Nachmittag
            ' Only cultures with an AM designator upper-case the text. The caret is saved and
            ' restored around the replacement, and iLock makes the TextChanged raised by that
            ' replacement return at once.
            Dim SelStart As Integer = Me.SelectionStart
            If SelStart < 0 Then SelStart = 0
            MyBase.Text = MyBase.Text.ToUpper
            Me.SelectionStart = SelStart
        End If
        '###########################################

        If TestStop Then
            iLock = False
            Exit Sub
        End If
        ' While the box is focused the user is still typing, so normalising is left to Validating.
        ' Changes made while it is not focused come from code and are normalised at once.
        If Not Me.Focused Then
            ZeitStringOK()
        End If
        iLock = False
    End Sub

    Private Sub mTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        TestStop = True
        ' Empty text passes. Anything that is not a time is cleared, and e.Cancel keeps the focus
        ' in the box.
        If Not ZeitStringOK() Then
            MyBase.Text = ""
            e.Cancel = True
            RaiseEvent ValueError(Me, 1)
        End If
        TestStop = False
    End Sub

    Private Function ZeitStringOK() As Boolean
        Dim iret As Boolean = True
        Try
            If Not MyBase.Text.Trim = "" Then
                ' Short entries are read as whole hours: "9" becomes "9:00" and "14" becomes
                ' "14:00" when ":" is the separator.
                If MyBase.Text.Length < 3 Then
                    MyBase.Text = MyBase.Text & mTimeSeparator & "00"
                End If
                If Not IsDate(MyBase.Text) Then
                    iret = False
                Else
                    ' A valid time is rewritten in the culture's short time pattern.
                    MyBase.Text = CDate(MyBase.Text).ToShortTimeString
                End If
            End If
        Catch
            ' Any exception during the check also counts as invalid.
            iret = False
        End Try
        Return iret
    End Function

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            If IsDate(Value) Then
                Dim xValue As DateTime = CDate(Value)
                MyBase.Text = xValue.ToShortTimeString
            Else
                MyBase.Text = ""
            End If

        End Set
    End Property

    <Description("Gibt den Wert als Datum zurück.")> _
    Public Property Value() As DateTime
        Get
            ' When the text is not a date, the getter ends without Return and yields the default
            ' DateTime, DateTime.MinValue.
            If IsDate(MyBase.Text) Then
                Return CDate(MyBase.Text)
            End If
        End Get
        Set(ByVal Value As DateTime)
            If IsDate(Value) Then
                MyBase.Text = Value.ToShortTimeString
            Else
                MyBase.Text = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wird bei der Wertzuweisung der Textbox und bei der Validierung ausgelöst, wenn eine Ungültiger Wert eingegeben wurde.
    ''' </summary>
    ''' <param name="Sender">Das sendende Object.</param>
    ''' <param name="Status">Status, derzeit immer 1.</param>
    ''' <remarks>Die Eingabe wird mit dem Leerstring überschrieben.</remarks>
    ''' <history>
    ''' 20.09.10
    ''' </history>
    Public Event ValueError(Sender As cTextBoxTimeOnly, Status As Integer)

End Class
