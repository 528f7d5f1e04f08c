''' <summary>
''' Holds one location record as thirteen settable values, with no validation, parsing or behaviour
''' of its own, so callers may fill and read its properties in any order.
''' </summary>
Public Class clsLocation

	''' <summary>
	''' Every string field starts as an empty string rather than Nothing, so each getter returns ""
	''' until a caller sets another value.
	''' </summary>
	Private mID As String = ""
	Private mLocationName As String = ""
	''' <summary>
	''' Mobil is the only numeric field and defaults to 0.
	''' </summary>
	Private mMobil As Int32 = 0
	Private mStrasse1 As String = ""
	Private mPLZ As String = ""
	Private mOrt As String = ""
	Private mLand As String = ""
	Private mLatitude As String = ""
	Private mLongitude As String = ""
	Private mInfotext As String = ""
	Private mLogo As String = ""
	Private mAvailable As String = ""
	Private mTelefon As String = ""

	Public Property Telefon() As String
		Get
			Return mTelefon
		End Get
		Set(ByVal Value As String)
			mTelefon = Value
		End Set
	End Property

	''' <summary>
	''' Available is free text rather than a Boolean, and nothing here interprets it.
	''' </summary>
	Public Property Available() As String
		Get
			Return mAvailable
		End Get
		Set(ByVal Value As String)
			mAvailable = Value
		End Set
	End Property

	''' <summary>
	''' No uniqueness or format check is applied to ID.
	''' </summary>
	Public Property ID() As String
		Get
			Return mID
		End Get
		Set(ByVal Value As String)
			mID = Value
		End Set
	End Property

	Public Property LocationName() As String
		Get
			Return mLocationName
		End Get
		Set(ByVal Value As String)
			mLocationName = Value
		End Set
	End Property

	Public Property Mobil() As Int32
		Get
			Return mMobil
		End Get
		Set(ByVal Value As Int32)
			mMobil = Value
		End Set
	End Property

	Public Property Strasse1() As String
		Get
			Return mStrasse1
		End Get
		Set(ByVal Value As String)
			mStrasse1 = Value
		End Set
	End Property

	Public Property PLZ() As String
		Get
			Return mPLZ
		End Get
		Set(ByVal Value As String)
			mPLZ = Value
		End Set
	End Property

	Public Property Ort() As String
		Get
			Return mOrt
		End Get
		Set(ByVal Value As String)
			mOrt = Value
		End Set
	End Property

	Public Property Land() As String
		Get
			Return mLand
		End Get
		Set(ByVal Value As String)
			mLand = Value
		End Set
	End Property

	''' <summary>
	''' Coordinates are stored exactly as set, with no parsing or range check, so numeric conversion
	''' is left to the caller.
	''' </summary>
	Public Property Latitude() As String
		Get
			Return mLatitude
		End Get
		Set(ByVal Value As String)
			mLatitude = Value
		End Set
	End Property

	Public Property Longitude() As String
		Get
			Return mLongitude
		End Get
		Set(ByVal Value As String)
			mLongitude = Value
		End Set
	End Property

	Public Property Infotext() As String
		Get
			Return mInfotext
		End Get
		Set(ByVal Value As String)
			mInfotext = Value
		End Set
	End Property

	Public Property Logo() As String
		Get
			Return mLogo
		End Get
		Set(ByVal Value As String)
			mLogo = Value
		End Set
	End Property
End Class
