''' <summary>
''' Binds to one TextBox and keeps it holding a time in the current culture's short time format.
''' KeyPress lets through only digits, space, backspace, the time separator and the characters of
''' the AM and PM designators. TextChanged upper-cases the text and rechecks it when the box is
''' unfocused. Validating blocks focus loss on unparsable input and raises TextError or TextOK.
''' ZeitStringOK is the shared parse-and-reformat step, and TestStop marks writes made by this
''' class.
''' </summary>
Friend Class clsInputTime
    Friend Event TextError(ByVal ErrTextBox As TextBox, ByVal FormatString As String)

    Friend Event TextOK(ByVal ErrTextBox As TextBox)

    Private TestStop As Boolean
    Private mFormatDummy As String
    Private mTimeSeparator As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.TimeSeparator
    Private mShortTimePattern As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.ShortTimePattern
    Private mLongTimePattern As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.LongTimePattern
    Private mVormittagZeichen As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.AMDesignator
    Private mNachmittagZeichen As String = System.Globalization.DateTimeFormatInfo.CurrentInfo.PMDesignator
    Private mTestString As String = " 0123456789" & mTimeSeparator & Chr(8) & mVormittagZeichen & mNachmittagZeichen
    Private WithEvents mTextBox As TextBox

    Friend Sub New(ByVal TextBox As TextBox, Optional ByVal AutoSize As Boolean = False)
        mTextBox = TextBox
        ' Typed keys are upper-cased before lookup, so the allowed list is upper-cased too;
        ' lower-case designator letters then still match.
        mTestString = mTestString.ToUpper
        Me.mFormatDummy = TimeSerial(10, 20, 30).ToShortTimeString
        If AutoSize Then
            Dim CGR As New clSchriftGroesse(Me.mFormatDummy, mTextBox.Font)
            mTextBox.Width = CGR.Width + 3
            mTextBox.Height = CGR.Height
            CGR = Nothing
            If Me.ZeitStringOK = False Then
                Me.mTextBox.Text = ""
            End If
        End If
    End Sub

    Private Sub mTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles mTextBox.KeyPress
        TestStop = True
        If Not mTestString.IndexOf(e.KeyChar.ToString.ToUpper) > -1 Then
            e.Handled = True
        End If
        TestStop = False
    End Sub

    Private Sub mTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.TextChanged
        ' Assigning Text below raises TextChanged again; InHere makes that nested call do nothing.
        Static InHere As Boolean
        If Not InHere Then
            InHere = True
            'IM-Editor: Zeit in Großbuchstaben ausgeben
            If mVormittagZeichen <> "" Then
                ' Runs only in cultures that define an AM designator; assigning Text resets the
                ' caret, so its position is saved and restored.
                Dim sa As Integer
                sa = mTextBox.SelectionStart
                If sa < 0 Then sa = 0
                mTextBox.Text = mTextBox.Text.ToUpper
                mTextBox.SelectionStart = sa

            End If
            If TestStop = False Then
                If mTextBox.Focused = False Then
                    ZeitStringOK()
                End If
            End If
            InHere = False
        End If
    End Sub

    Private Sub mTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mTextBox.Validating
        'Gültigkeit der Eingabe prüfen
        TestStop = True
        If Not ZeitStringOK() Then
            'Alles Murks => Löschen
            mTextBox.Text = ""
            ' The text was cleared above, so the next validation finds blank text, which passes.
            e.Cancel = True
            RaiseEvent TextError(mTextBox, mFormatDummy)
        Else
            RaiseEvent TextOK(mTextBox)
        End If
        TestStop = False
    End Sub
    Private Function ZeitStringOK() As Boolean
        Dim ZRetval As Boolean = True
        Try
            ' Blank text counts as valid.
            If mTextBox.Text.Trim <> "" Then
                If Not IsDate(mTextBox.Text) Then
                    ZRetval = False
                Else
                    ' Example: with a short time pattern of HH:mm, the entry 14:30:15 is rewritten
                    ' as 14:30; any date part is dropped.
                    mTextBox.Text = CDate(mTextBox.Text).ToShortTimeString
                End If
            End If
        Catch
            ' Exceptions are absorbed; the global flag is set and the entry is reported invalid.
            gbl_ErrorBehandelt = True
            ZRetval = False
        End Try
        Return ZRetval
    End Function
End Class
