''' <summary>
''' Binds to one TextBox and keeps it holding a date strictly between modResiStart.MinDatum and
''' MaxDatum. KeyPress filters keystrokes, GotFocus switches the text to short form for editing, and
''' Validating checks the text through DateStringOK, which blocks focus loss and raises TextError on
''' failure or TextOK on success. DateStringOK is the shared parse-store-reformat routine behind
''' Value, Validating and TextChanged. TestStop is raised around the class's own text writes so
''' TextChanged skips its recheck.
''' </summary>
Friend Class clsInputDate
    Friend Event TextError(ByVal ErrTextBox As TextBox, ByVal FormatString As String)

    Friend Event TextOK(ByVal ErrTextBox As TextBox)

    Private mDateSeparator As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator
    Private mShortDatePattern As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
    Private mLongDatePattern As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.LongDatePattern
    Private mValue As Date
    ''' <summary>
    ''' Characters KeyPress lets through: space, digits, the culture's date separator and Chr(8),
    ''' the backspace that arrives as a key character.
    ''' </summary>
    Private mTestString As String = " 0123456789" & mDateSeparator & Chr(8)
    Private mFormatDummy As String
    Private mToShort As Boolean
    Private TestStop As Boolean
    Private WithEvents mTextBox As TextBox

    Friend Sub New(ByVal MyTextBox As TextBox, Optional ByVal ToShort As Boolean = True, Optional ByVal AutoSize As Boolean = False)
        mTextBox = MyTextBox
        mToShort = ToShort
        If Me.mToShort Then
            ' The sample date is formatted as the box will display it, so its text can size the
            ' box.
            Me.mFormatDummy = DateSerial(2079, 12, 28).ToShortDateString
        Else
            Me.mFormatDummy = DateSerial(2079, 12, 28).ToLongDateString
        End If
        If AutoSize Then
            Dim clSchriftGroesse As New clSchriftGroesse(Me.mFormatDummy, Me.mTextBox.Font)
            Me.mTextBox.Width = clSchriftGroesse.Width + 4
            Me.mTextBox.Height = clSchriftGroesse.Height
            clSchriftGroesse = Nothing
        End If
        ' After sizing, the sample is reset to short form, so TextError always passes a short-date
        ' sample, even in long mode.
        Me.mFormatDummy = DateSerial(2079, 12, 28).ToShortDateString
        If Not Me.DateStringOK Then
            Me.mTextBox.Text = ""
            Me.mValue = modResiStart.MinDatum
        End If
    End Sub

    Public Property Value As Date
        Get
            Dim DateString As Date
            ' Each read re-parses the current text; if that fails, DateString keeps Date's default
            ' value, which is returned rather than MinDatum.
            If Me.DateStringOK Then
                If (Me.mValue < modResiStart.MinDatum) Then
                    Me.mValue = modResiStart.MinDatum
                End If
                DateString = Me.mValue
            End If
            Return DateString
        End Get
        Set(ByVal value As Date)
            Me.mValue = value
            ' Both bounds are exclusive: setting exactly MinDatum, or anything on or past
            ' MaxDatum, clears the box.
            If ((Me.mValue > modResiStart.MinDatum) And (Me.mValue < modResiStart.MaxDatum)) Then
                ' Writing Text raises TextChanged; when the box is unfocused, that re-parses and
                ' reformats the text to the short or long date form, so the time part ToString
                ' adds is not shown.
                Me.mTextBox.Text = value.ToString
            Else
                Me.mValue = modResiStart.MinDatum
                Me.mTextBox.Text = ""
            End If
        End Set
    End Property

    Private Function DateStringOK() As Boolean
        Dim flag As Boolean = True
        Try
            ' Blank text counts as valid and resets the value to MinDatum.
            If (Me.mTextBox.Text.Trim <> "") Then
                If Not IsDate(Me.mTextBox.Text) Then
                    flag = False
                Else
                    Me.mValue = CDate(Me.mTextBox.Text)
                    ' Text that parses but lies outside the bounds is cleared and still returns
                    ' True; only unparsable text or an exception yields False.
                    If ((Me.mValue > modResiStart.MinDatum) And (Me.mValue < modResiStart.MaxDatum)) Then
                        ' Suppresses the TextChanged recheck that the reformatting write below
                        ' would otherwise trigger.
                        Me.TestStop = True
                        If Me.mToShort Then
                            Me.mTextBox.Text = Me.mValue.ToShortDateString
                        Else
                            Me.mTextBox.Text = Me.mValue.ToLongDateString
                        End If
                    Else
                        Me.mTextBox.Text = ""
                        Me.mValue = modResiStart.MinDatum
                    End If
                    Me.TestStop = False
                End If
            Else
                Me.mValue = modResiStart.MinDatum
            End If
        Catch
            ' Exceptions are absorbed; the global flag is set and the entry is reported invalid.
            modResiStart.gbl_ErrorBehandelt = True
            flag = False
        End Try
        Return flag
    End Function

    Private Sub mTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mTextBox.Validating
        Me.TestStop = True
        If Not Me.DateStringOK Then
            Me.mTextBox.Text = ""
            ' Focus stays in the box; because the text was just cleared, the next validation finds
            ' blank text and passes.
            e.Cancel = True
            RaiseEvent TextError(Me.mTextBox, Me.mFormatDummy)
        Else
            RaiseEvent TextOK(Me.mTextBox)
        End If
        Me.TestStop = False
    End Sub

    Private Sub mTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mTextBox.KeyPress
        Me.TestStop = True
        If (Me.mTestString.IndexOf(e.KeyChar.ToString.ToUpper) > -1) Then
            e.Handled = False
        Else
            ' Any other character, for example a letter, is discarded.
            e.Handled = True
        End If
        Me.TestStop = False
    End Sub

    Private Sub mTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mTextBox.TextChanged
        If Not Me.TestStop Then
            ' The entry is checked again only when this box does not have input focus.
            If Not Me.mTextBox.Focused Then
                Me.DateStringOK()
            End If
        End If
    End Sub

    Private Sub mTextBox_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles mTextBox.GotFocus
        ' On entry the date is shown in short form even in long mode; the next validation restores
        ' the chosen form.
        If (Me.mTextBox.Text.Trim.Length > 0) AndAlso IsDate(Me.mTextBox.Text) Then
            Me.mValue = CDate(Me.mTextBox.Text)
            Me.TestStop = True
            Me.mTextBox.Text = Me.mValue.ToShortDateString
            Me.TestStop = False
        End If
    End Sub
End Class
