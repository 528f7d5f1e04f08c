''' <summary>
''' Holds one language entry: number, German name, shown name and uppercase short code. Assigning
''' NameDeutsch also resets NameDisplay to the same text. A translated NameDisplay must therefore be
''' set after NameDeutsch, or it is lost.
''' </summary>
Public Class clsSprache

#Region "Properties Intern"
	Private mNummer As Integer
	Friend Property Nummer() As Integer
		Get
			Return mNummer
		End Get
		Set(ByVal Value As Integer)
			mNummer = Value
		End Set
	End Property

	Private mNameDeutsch As String
	Friend Property NameDeutsch() As String
		Get
			Return mNameDeutsch
		End Get
		Set(ByVal Value As String)
			mNameDeutsch = Value
			mNameDisplay = mNameDeutsch
		End Set
	End Property

	Private mNameDisplay As String
	Friend Property NameDisplay() As String
		Get
			Return mNameDisplay
		End Get
		Set(ByVal Value As String)
			mNameDisplay = Value
		End Set
	End Property

	Private mKurzform As String
	Friend Property Kurzform() As String
		Get
			Return mKurzform
		End Get
		Set(ByVal Value As String)
			mKurzform = Value
		End Set
	End Property

#End Region

End Class
