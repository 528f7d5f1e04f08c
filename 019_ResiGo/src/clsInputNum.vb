''' <summary>
''' Restricts a WinForms TextBox to numeric input and keeps its text formatted by the format name
''' given to the constructor. The constructor takes the currency symbol and separators from the
''' current culture, builds the set of allowed keys for the format, and normalises the initial text.
''' While the box has focus, the value is shown in plain "General Number" form. Outside focus, each
''' text change is reparsed and reformatted through NumStringOK. EndTest does the final check,
''' optionally against MinValue and MaxValue, and raises TextOK or TextValueError; the Validating
''' handler runs it unless an outside EndTest call has just done so.
''' </summary>
Class clsInputNum

	Friend Event TextError(ByVal ErrTextBox As TextBox, ByVal FormatString As String)
	Friend Event TextValueError(ByVal ErrTextBox As TextBox)
	Friend Event TextOK(ByVal ErrTextBox As TextBox)

	Private mFormatString As String = ""
	''' <summary>
	''' Set while the class itself rewrites the text, so that TextChanged does not reparse halfway
	''' through.
	''' </summary>
	Private TestStop As Boolean
	Private mCurrencySymbol As String
	Private mDecimalSeparator As String
	Private mGroupSeparator As String
	Private mFormatDummy As String
	Private mTestString As String
	WithEvents mTextBox As TextBox
	Private mValue As Decimal
	Private mMinValue As Decimal
	Private mMaxValue As Decimal
	Private mValueTest As Boolean = False
	Private ValidatingIsErledigt As Boolean

	Friend Sub New(ByVal MyTextBox As TextBox, ByVal FormatString As String)
		'Parameter müssen bestehen
		'   MyTextBox   : Steuerlement, das überprüft werden soll
		'   Formatstring nach dem Muster  "General Number" , "Fixed" , Currency, ""
		Dim NumberFormatInfo1 As Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
		mCurrencySymbol = NumberFormatInfo1.CurrencySymbol
		mDecimalSeparator = NumberFormatInfo1.CurrencyDecimalSeparator
		mGroupSeparator = NumberFormatInfo1.CurrencyGroupSeparator
		NumberFormatInfo1 = Nothing
		mTextBox = MyTextBox
		mFormatString = FormatString
		BildTeststring()
		' Non-numeric starting text is cleared. Numeric text has already been rewritten in the
		' chosen format inside NumStringOK.
		If Not NumStringOK() Then
			mTextBox.Text = ""
			mValue = 0
		End If
	End Sub
	Public Property ValueTest() As Boolean
		Get
			ValueTest = mValueTest
		End Get
		Set(ByVal value As Boolean)
			mValueTest = value
		End Set
	End Property

	Public Property MinValue() As Decimal
		Get
			' The getters of MinValue, MaxValue and Value all call NumStringOK first. Reading them
			' therefore reparses the text and may reformat it, and they return 0 while the text is
			' not numeric.
			If NumStringOK() Then
				MinValue = mMinValue
			Else
				MinValue = 0
			End If
		End Get
		Set(ByVal value As Decimal)
			mMinValue = value
		End Set
	End Property

	Public Property MaxValue() As Decimal
		Get
			If NumStringOK() Then
				MaxValue = mMaxValue
			Else
				MaxValue = 0
			End If
		End Get
		Set(ByVal value As Decimal)
			mMaxValue = value
		End Set
	End Property
	Public Property Value() As Decimal
		Get
			If NumStringOK() Then
				Value = mValue
			Else
				Value = 0
			End If
		End Get
		Set(ByVal value As Decimal)
			mValue = value
			mTextBox.Text = value.ToString
		End Set
	End Property

	Private Sub BildTeststring()
		' Allowed keys depend on the format. Currency also permits space, sign, currency symbol
		' and separators. Fixed and Standard permit sign and separators, using the currency
		' separators of the culture. General and empty formats permit digits only. Backspace is
		' allowed in every case.
		Select Case mFormatString
			Case "Currency", "C", "c"
				mFormatDummy = FormatCurrency(1000.55)
				mTestString = " 0123456789-+" + mCurrencySymbol + mDecimalSeparator + mGroupSeparator + vbBack
			Case "Fixed", "F", "f", "Standard", "N", "n"
				mFormatDummy = Format("1000.55", "Fixed")
				mTestString = "0123456789-+" + mDecimalSeparator + mGroupSeparator + vbBack
			Case "General Number", "G", "g"
				mFormatDummy = Format("1000", "General Number")
				mTestString = "0123456789" + vbBack
			Case ""
				mFormatDummy = "10-00/55,0.0"
				mTestString = "0123456789" + vbBack
		End Select
	End Sub

	Private Function NumStringOK() As Boolean
		Dim Retvar As Boolean = True
		Try
			If mTextBox.Text.Trim.Length > 0 Then
				If Not IsNumeric(mTextBox.Text) Then
					Retvar = False
					mValue = 0
				Else
					' The text is converted to Decimal under the current culture and then written
					' back formatted. For example, with "Fixed" under en-US, "1000.5" becomes
					' "1000.50".
					mValue = mTextBox.Text
					mTextBox.Text = Format(mValue, mFormatString)
				End If
			Else
				mValue = 0
			End If
		Catch
			gbl_ErrorBehandelt = True  '25.10.14
			Retvar = False
		End Try
		Return Retvar
	End Function

	Private Sub mTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mTextBox.KeyPress
		TestStop = True
		' A key that is not in the allowed set is swallowed by marking it as handled.
		If mTestString.IndexOf(e.KeyChar.ToString.ToUpper) > -1 Then
			e.Handled = False
		Else
			e.Handled = True
		End If
		TestStop = False
	End Sub

	Private Sub mTextBox_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mTextBox.Validating
		' EndTest always sets this flag. The Validating that follows an EndTest call from outside is
		' therefore skipped once; a call from here clears the flag again.
		If ValidatingIsErledigt Then
			ValidatingIsErledigt = False
			Exit Sub
		End If
		' Cancelling keeps the focus in the text box until its content passes.
		If Not EndTest() Then
			e.Cancel = True
		End If
		ValidatingIsErledigt = False
	End Sub

	Friend Function EndTest() As Boolean
		Dim Retvar As Boolean = True
		ValidatingIsErledigt = True
		TestStop = True
		If Not NumStringOK() Then
			mTextBox.Text = ""
			mValue = 0
			Retvar = False
		ElseIf mValueTest Then '28.05.13
			Dim Fehler As Boolean = False
			' Both limits are inclusive: with MinValue 1 and MaxValue 10, the value 10 passes and
			' 10.01 is cleared.
			If mValue < mMinValue Then Fehler = True
			If mValue > mMaxValue Then Fehler = True
			If Fehler Then
				mTextBox.Text = ""
				mValue = 0
				Retvar = False
			End If
		End If
		TestStop = False
		If Retvar Then
			RaiseEvent TextOK(mTextBox)
		Else
			RaiseEvent TextValueError(mTextBox)
		End If
		Return Retvar
	End Function

	Private Sub mTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.GotFocus
		If mTextBox.Text.Trim.Length > 0 Then
			If IsNumeric(mTextBox.Text) Then
				mValue = mTextBox.Text
				If mFormatString <> "" Then
					TestStop = True
					' Shows the raw number for editing. For example, with "Fixed" under en-US,
					' "1,000.55" becomes "1000.55".
					mTextBox.Text = Format(mValue, "General Number")
					TestStop = False
				End If
			End If
		End If
	End Sub

	Private Sub mTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox.TextChanged
		If Not TestStop Then
			' Nothing is reformatted while the user types. The format is applied again by EndTest
			' when the box is validated on leaving.
			If mTextBox.Focused Then Exit Sub
			NumStringOK()
		End If
	End Sub

End Class
