''' <summary>
''' One booking as stored in the Reservations table. Its rooms, guests, add-ons and third-party
''' add-ons live in child collections. Saving writes the booking row first and then every child,
''' each carrying the booking's new key.
''' </summary>
Public Class clsd21Reservation
    ''' <summary>
    ''' Stays 0 until Insert stores the key returned by ExecuteQKey, or until LoadAll sets it from
    ''' the ResID column.
    ''' </summary>
    Private mResID As Integer = 0


#Region "Properties"
    ''' <summary>
    ''' Zero is the starting value. LoadAllOhneResiGoNr selects exactly the rows still holding 0, so
    ''' a booking saved without a number shows up in that list.
    ''' </summary>
    Private mResiGoResNr As Integer = 0
    ''' <summary>
    ''' UID and RefUID are plain integers written unchanged as the second and third columns of
    ''' Insert. Nothing in this class links RefUID to another booking's UID or treats 0 specially.
    ''' </summary>
    Private mUID As Integer = 0
    Private mRefUID As Integer = 0
    Private mPropertyID As Integer = 0
    ''' <summary>
    ''' Status and StatusString are kept independently, and setting one never updates the other. The
    ''' same holds for Typ/TypString, Currency/CurrencyString, CardType/CardTypeString, the smoking
    ''' preference pair and the cancellation value type pair, so a caller who changes a code must
    ''' also set its text if both are to agree in the stored row.
    ''' </summary>
    Private mStatus As Integer = 0
    Private mStatusString As String = ""
    Private mTyp As Integer = 0
    Private mTypString As String = ""
    ''' <summary>
    ''' Has no initializer, so a booking whose Created is never set keeps DateTime's default value,
    ''' midnight on 1 January of year 1. Insert writes that value through its {@} placeholder like
    ''' any other date.
    ''' </summary>
    Private mCreated As DateTime
    ''' <summary>
    ''' The four sums are independent values. Nothing here adds SumRooms, SumAddOns and
    ''' SumThirdPartyAddOns into SumTotal or compares them with the child collections, so keeping
    ''' them consistent is up to the caller.
    ''' </summary>
    Private mSumTotal As Decimal = 0
    Private mSumRooms As Decimal = 0
    Private mSumAddOns As Decimal = 0
    Private mSumThirdPartyAddOns As Decimal = 0
    ''' <summary>
    ''' Written to and read from the CurrencyEnum column, not a column named Currency.
    ''' </summary>
    Private mCurrency As Integer = 0
    ''' <summary>
    ''' Holds the text form of the currency next to the integer in mCurrency. Its setter is the only
    ''' one in the class that passes 20 to Fl.TeststringLen.
    ''' </summary>
    Private mCurrencyString As String = ""
    Private mTitle As String = ""
    Private mLanguageAsIso6392 As String = ""
    Private mStreet As String = ""
    Private mZipCode As String = ""
    Private mCity As String = ""
    Private mState As String = ""
    Private mCountry As String = ""
    Private mCountryAsIso6392 As String = ""
    Private mPhone As String = ""
    Private mPhone2 As String = ""
    Private mMobile As String = ""
    Private mMobile2 As String = ""
    Private mFax As String = ""
    Private mFax2 As String = ""
    Private mEmail As String = ""
    Private mEmail2 As String = ""
    Private mUrl As String = ""
    Private mUrl2 As String = ""
    Private mCardType As Integer = 0
    Private mCardTypeString As String = ""
    ''' <summary>
    ''' Stored exactly as set, apart from the length argument of 50 in its setter. This class
    ''' neither builds nor checks the masking.
    ''' </summary>
    Private mNumberMasked As String = ""
    Private mValidUntilMonth As Integer = 0
    Private mValidUntilYear As Integer = 0
    Private mOwner As String = ""
    Private mComments As String = ""
    Private mChannelUID As Integer = 0
    Private mChannelName As String = ""
    Private mAgentUID As Integer = 0
    Private mAgentName As String = ""
    Private mOptionsSmokingPreferece As Integer = 0
    Private mOptionsSmokingPrefereceString As String = ""
    Private mOptionsArrivalTime As String = ""
    ''' <summary>
    ''' Insert writes this value through the {!} placeholder, and writes
    ''' ResExternalHasCancellationFees the same way.
    ''' </summary>
    Private mOptionsNewsletterSubscribed As Boolean = False
    Private mResExternalDataNumber As String = ""
    Private mResExternalDataRateCode As String = ""
    Private mResExternalDataUniqueID As String = ""
    ''' <summary>
    ''' The external cancellation fields are stored side by side without cross-checks. Period, value
    ''' and value type are written even when this flag is False.
    ''' </summary>
    Private mResExternalHasCancellationFees As Boolean = False
    Private mResExternalCancellationPeriod As Integer = 0
    Private mResExternalCancellationValue As Decimal = 0
    Private mResExternalCancellationValueType As Integer = 0
    Private mResExternalCancellationValueTypeString As String = ""
    Private mResExternalAgentyIATA As String = ""
#End Region

#Region "Instanzen"
    ''' <summary>
    ''' Read from pp.ConD21DB once, when the object is constructed. Insert sends both its ImplantSQL
    ''' and its ExecuteQKey calls through this same object, so a booking keeps using whatever
    ''' connection it got at creation.
    ''' </summary>
    Private MyCon As clsConnectionOleDB = pp.ConD21DB
    Private rdr As OleDb.OleDbDataReader
    ''' <summary>
    ''' Columns in the same order as the Insert column list, without ResID.
    ''' </summary>
    Private FeldString As String = "ResiGoResNr,UID,RefUID,PropertyID,Status,StatusString,Typ,TypString,Created,SumTotal,SumRooms,SumAddOns,SumThirdPartyAddOns,CurrencyEnum,CurrencyString,Title,LanguageAsIso6392,Street,ZipCode,City,State,Country,CountryAsIso6392,Phone,Phone2,Mobile,Mobile2,Fax,Fax2,Email,Email2,Url,Url2,CardType,CardTypeString,NumberMasked,ValidUntilMonth,ValidUntilYear,Owner,Comments,ChannelUID,ChannelName,AgentUID,AgentName,OptionsSmokingPreferece,OptionsSmokingPrefereceString,OptionsArrivalTime,OptionsNewsletterSubscribed,ResExternalDataNumber,ResExternalDataRateCode,ResExternalDataUniqueID,ResExternalHasCancellationFees,ResExternalCancellationPeriod,ResExternalCancellationValue,ResExternalCancellationValueType,ResExternalCancellationValueTypeString,ResExternalAgentyIATA"
#End Region

#Region "Kollektionen"
    ''' <summary>
    ''' These collections belong to this booking and are handed out by reference through Rooms,
    ''' Guests, AddOns and TPAddOns. Fill them through those accessors before calling
    ''' SaveD21Reservation.
    ''' </summary>
    Private mCRooms As New clsD21RoomCol
    ''' <summary>
    ''' Each collection is created together with the booking, so the accessors and
    ''' SaveD21Reservation never meet Nothing. An empty collection just makes its loop in
    ''' SaveD21Reservation do nothing.
    ''' </summary>
    Private mcGuest As New clsD21GuestCol
    Private mcAddOn As New clsD21AddOnCol
    Private mcTPAddOn As New clsD21TPAddOnCol
#End Region

#Region "Rückgabe Props"
    ''' <summary>
    ''' None of the four collections has a setter. Callers can change what a collection contains,
    ''' but they cannot replace the collection object itself.
    ''' </summary>
    Function Rooms() As clsD21RoomCol
        Return mCRooms
    End Function
    ''' <summary>
    ''' Returns the same mcGuest instance on every call, so guests added through one call are
    ''' visible to the next call and to the save loop.
    ''' </summary>
    Function Guests() As clsD21GuestCol
        Return mcGuest
    End Function
    Function AddOns() As clsD21AddOnCol
        Return mcAddOn
    End Function
    Function TPAddOns() As clsD21TPAddOnCol
        Return mcTPAddOn
    End Function
#End Region

#Region "Props"
    ''' <summary>
    ''' Type of a booking, as stored in Typ: the values of the service's ReservationTypes (Normal,
    ''' External, Package). FirmAgency is the booking of an outside agency.
    ''' </summary>
    Public Enum ReservationTyp
        ''' <summary>
        ''' Matches the default of mTyp, so a booking whose Typ is never set is stored as Normal.
        ''' </summary>
        Normal = 0
        FirmAgency = 1
        Package = 2
    End Enum

    ''' <summary>
    ''' The setter accepts any key, but SaveD21Reservation overwrites it through Insert before
    ''' stamping the children. For example, ResID set to 7 followed by a save that inserts a row
    ''' with key 42 leaves ResID at 42, and every child gets 42.
    ''' </summary>
    Public Property ResID() As Integer
        Get
            Return mResID
        End Get
        Set(ByVal value As Integer)
            mResID = value
        End Set
    End Property

    ''' <summary>
    ''' Written as the first column of Insert. Nothing here generates or checks the number, so it
    ''' stays 0 unless the caller sets it.
    ''' </summary>
    Public Property ResiGoResNr() As Integer
        Get
            Return mResiGoResNr
        End Get
        Set(ByVal value As Integer)
            mResiGoResNr = value
        End Set
    End Property

    Public Property UID() As Integer
        Get
            Return mUID
        End Get
        Set(ByVal value As Integer)
            mUID = value
        End Set
    End Property

    Public Property RefUID() As Integer
        Get
            Return mRefUID
        End Get
        Set(ByVal value As Integer)
            mRefUID = value
        End Set
    End Property

    Public Property PropertyID() As Integer
        Get
            Return mPropertyID
        End Get
        Set(ByVal value As Integer)
            mPropertyID = value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is accepted, and StatusString is not derived from it.
    ''' </summary>
    Public Property Status() As Integer
        Get
            Return mStatus
        End Get
        Set(ByVal value As Integer)
            mStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Every string setter passes the value through Fl.TeststringLen with its own limit, here 50.
    ''' Loaded values pass through the same setters, because the collection fills bookings via these
    ''' properties.
    ''' </summary>
    Public Property StatusString() As String
        Get
            Return mStatusString
        End Get
        Set(ByVal value As String)
            mStatusString = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' Declared as Integer rather than ReservationTyp, so values outside 0 to 2 are stored without
    ''' complaint. When reading, compare against the enum members, for example Typ =
    ''' ReservationTyp.Package to test for 2.
    ''' </summary>
    Public Property Typ() As Integer
        Get
            Return mTyp
        End Get
        Set(ByVal value As Integer)
            mTyp = value
        End Set
    End Property

    Public Property TypString() As String
        Get
            Return mTypString
        End Get
        Set(ByVal value As String)
            mTypString = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' The DateTime goes to Insert unchanged, with no range check and no time-zone conversion.
    ''' </summary>
    Public Property Created() As DateTime
        Get
            Return mCreated
        End Get
        Set(ByVal value As DateTime)
            mCreated = value
        End Set
    End Property

    ''' <summary>
    ''' Decimals go into Insert through the {€} placeholder, as do the other three sums and
    ''' ResExternalCancellationValue.
    ''' </summary>
    Public Property SumTotal() As Decimal
        Get
            Return mSumTotal
        End Get
        Set(ByVal value As Decimal)
            mSumTotal = value
        End Set
    End Property

    Public Property SumRooms() As Decimal
        Get
            Return mSumRooms
        End Get
        Set(ByVal value As Decimal)
            mSumRooms = value
        End Set
    End Property

    Public Property SumAddOns() As Decimal
        Get
            Return mSumAddOns
        End Get
        Set(ByVal value As Decimal)
            mSumAddOns = value
        End Set
    End Property

    Public Property SumThirdPartyAddOns() As Decimal
        Get
            Return mSumThirdPartyAddOns
        End Get
        Set(ByVal value As Decimal)
            mSumThirdPartyAddOns = value
        End Set
    End Property

    ''' <summary>
    ''' Only this integer is written to the CurrencyEnum column. The currency's name goes separately
    ''' into CurrencyString, which is set on its own.
    ''' </summary>
    Public Property Currency() As Integer
        Get
            Return mCurrency
        End Get
        Set(ByVal value As Integer)
            mCurrency = value
        End Set
    End Property

    Public Property CurrencyString() As String
        Get
            Return mCurrencyString
        End Get
        Set(ByVal value As String)
            mCurrencyString = Fl.TeststringLen(value, 20)
        End Set
    End Property

    Public Property Title() As String
        Get
            Return mTitle
        End Get
        Set(ByVal value As String)
            mTitle = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' The setter checks the value against no code list; it only passes it to Fl.TeststringLen with
    ''' 50.
    ''' </summary>
    Public Property LanguageAsIso6392() As String
        Get
            Return mLanguageAsIso6392
        End Get
        Set(ByVal value As String)
            mLanguageAsIso6392 = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' Street, City and the phone, mobile, fax, e-mail and URL pairs all pass 100 as the length
    ''' argument. State and Country pass 50, and ZipCode passes 10.
    ''' </summary>
    Public Property Street() As String
        Get
            Return mStreet
        End Get
        Set(ByVal value As String)
            mStreet = Fl.TeststringLen(value, 100)
        End Set
    End Property

    ''' <summary>
    ''' ZipCode and OptionsArrivalTime get the smallest limit, 10.
    ''' </summary>
    Public Property ZipCode() As String
        Get
            Return mZipCode
        End Get
        Set(ByVal value As String)
            mZipCode = Fl.TeststringLen(value, 10)
        End Set
    End Property

    Public Property City() As String
        Get
            Return mCity
        End Get
        Set(ByVal value As String)
            mCity = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property State() As String
        Get
            Return mState
        End Get
        Set(ByVal value As String)
            mState = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' Country and CountryAsIso6392 are separate columns, and neither setter fills in the other.
    ''' </summary>
    Public Property Country() As String
        Get
            Return mCountry
        End Get
        Set(ByVal value As String)
            mCountry = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property CountryAsIso6392() As String
        Get
            Return mCountryAsIso6392
        End Get
        Set(ByVal value As String)
            mCountryAsIso6392 = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property Phone() As String
        Get
            Return mPhone
        End Get
        Set(ByVal value As String)
            mPhone = Fl.TeststringLen(value, 100)
        End Set
    End Property

    ''' <summary>
    ''' Each second phone, mobile, fax, e-mail and URL value is its own column with no link to the
    ''' first. When it is never set, an empty string is written, because every string field starts
    ''' as "".
    ''' </summary>
    Public Property Phone2() As String
        Get
            Return mPhone2
        End Get
        Set(ByVal value As String)
            mPhone2 = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Mobile() As String
        Get
            Return mMobile
        End Get
        Set(ByVal value As String)
            mMobile = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Mobile2() As String
        Get
            Return mMobile2
        End Get
        Set(ByVal value As String)
            mMobile2 = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Fax() As String
        Get
            Return mFax
        End Get
        Set(ByVal value As String)
            mFax = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Fax2() As String
        Get
            Return mFax2
        End Get
        Set(ByVal value As String)
            mFax2 = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Email() As String
        Get
            Return mEmail
        End Get
        Set(ByVal value As String)
            mEmail = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Email2() As String
        Get
            Return mEmail2
        End Get
        Set(ByVal value As String)
            mEmail2 = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Url() As String
        Get
            Return mUrl
        End Get
        Set(ByVal value As String)
            mUrl = Fl.TeststringLen(value, 100)
        End Set
    End Property

    Public Property Url2() As String
        Get
            Return mUrl2
        End Get
        Set(ByVal value As String)
            mUrl2 = Fl.TeststringLen(value, 100)
        End Set
    End Property

    ''' <summary>
    ''' CardType is written with {#} and CardTypeString with {$}. The pair sits at positions 34 and
    ''' 35 of the Insert column list, counting from ResiGoResNr as 1.
    ''' </summary>
    Public Property CardType() As Integer
        Get
            Return mCardType
        End Get
        Set(ByVal value As Integer)
            mCardType = value
        End Set
    End Property

    Public Property CardTypeString() As String
        Get
            Return mCardTypeString
        End Get
        Set(ByVal value As String)
            mCardTypeString = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property NumberMasked() As String
        Get
            Return mNumberMasked
        End Get
        Set(ByVal value As String)
            mNumberMasked = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' No range check is made here or in ValidUntilYear; any integer is stored as given.
    ''' </summary>
    Public Property ValidUntilMonth() As Integer
        Get
            Return mValidUntilMonth
        End Get
        Set(ByVal value As Integer)
            mValidUntilMonth = value
        End Set
    End Property

    Public Property ValidUntilYear() As Integer
        Get
            Return mValidUntilYear
        End Get
        Set(ByVal value As Integer)
            mValidUntilYear = value
        End Set
    End Property

    ''' <summary>
    ''' Owner, Comments, ChannelName and AgentName get the largest limit, 250.
    ''' </summary>
    Public Property Owner() As String
        Get
            Return mOwner
        End Get
        Set(ByVal value As String)
            mOwner = Fl.TeststringLen(value, 250)
        End Set
    End Property

    Public Property Comments() As String
        Get
            Return mComments
        End Get
        Set(ByVal value As String)
            mComments = Fl.TeststringLen(value, 250)
        End Set
    End Property

    ''' <summary>
    ''' ChannelUID and AgentUID are plain integers that default to 0. Nothing here looks up
    ''' ChannelName or AgentName from them; each name is set and stored separately.
    ''' </summary>
    Public Property ChannelUID() As Integer
        Get
            Return mChannelUID
        End Get
        Set(ByVal value As Integer)
            mChannelUID = value
        End Set
    End Property

    Public Property ChannelName() As String
        Get
            Return mChannelName
        End Get
        Set(ByVal value As String)
            mChannelName = Fl.TeststringLen(value, 250)
        End Set
    End Property

    Public Property AgentUID() As Integer
        Get
            Return mAgentUID
        End Get
        Set(ByVal value As Integer)
            mAgentUID = value
        End Set
    End Property

    Public Property AgentName() As String
        Get
            Return mAgentName
        End Get
        Set(ByVal value As String)
            mAgentName = Fl.TeststringLen(value, 250)
        End Set
    End Property

    ''' <summary>
    ''' Stored with the {#} placeholder. OptionsSmokingPrefereceString is its separate text column
    ''' and is not derived from it.
    ''' </summary>
    Public Property OptionsSmokingPreferece() As Integer
        Get
            Return mOptionsSmokingPreferece
        End Get
        Set(ByVal value As Integer)
            mOptionsSmokingPreferece = value
        End Set
    End Property

    Public Property OptionsSmokingPrefereceString() As String
        Get
            Return mOptionsSmokingPrefereceString
        End Get
        Set(ByVal value As String)
            mOptionsSmokingPrefereceString = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property OptionsArrivalTime() As String
        Get
            Return mOptionsArrivalTime
        End Get
        Set(ByVal value As String)
            mOptionsArrivalTime = Fl.TeststringLen(value, 10)
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False and is written through the {!} placeholder in Insert.
    ''' </summary>
    Public Property OptionsNewsletterSubscribed() As Boolean
        Get
            Return mOptionsNewsletterSubscribed
        End Get
        Set(ByVal value As Boolean)
            mOptionsNewsletterSubscribed = value
        End Set
    End Property

    Public Property ResExternalDataNumber() As String
        Get
            Return mResExternalDataNumber
        End Get
        Set(ByVal value As String)
            mResExternalDataNumber = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property ResExternalDataRateCode() As String
        Get
            Return mResExternalDataRateCode
        End Get
        Set(ByVal value As String)
            mResExternalDataRateCode = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property ResExternalDataUniqueID() As String
        Get
            Return mResExternalDataUniqueID
        End Get
        Set(ByVal value As String)
            mResExternalDataUniqueID = Fl.TeststringLen(value, 50)
        End Set
    End Property

    Public Property ResExternalHasCancellationFees() As Boolean
        Get
            Return mResExternalHasCancellationFees
        End Get
        Set(ByVal value As Boolean)
            mResExternalHasCancellationFees = value
        End Set
    End Property

    ''' <summary>
    ''' Period and value type are plain integers with no range check, so 0 or a negative number is
    ''' written like any other value.
    ''' </summary>
    Public Property ResExternalCancellationPeriod() As Integer
        Get
            Return mResExternalCancellationPeriod
        End Get
        Set(ByVal value As Integer)
            mResExternalCancellationPeriod = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts negative values and any scale. Insert passes the Decimal through {€} as it is.
    ''' </summary>
    Public Property ResExternalCancellationValue() As Decimal
        Get
            Return mResExternalCancellationValue
        End Get
        Set(ByVal value As Decimal)
            mResExternalCancellationValue = value
        End Set
    End Property

    Public Property ResExternalCancellationValueType() As Integer
        Get
            Return mResExternalCancellationValueType
        End Get
        Set(ByVal value As Integer)
            mResExternalCancellationValueType = value
        End Set
    End Property

    Public Property ResExternalCancellationValueTypeString() As String
        Get
            Return mResExternalCancellationValueTypeString
        End Get
        Set(ByVal value As String)
            mResExternalCancellationValueTypeString = Fl.TeststringLen(value, 50)
        End Set
    End Property

    ''' <summary>
    ''' Passes 100 as the length argument, whereas every other ResExternal string setter passes 50.
    ''' </summary>
    Public Property ResExternalAgentyIATA() As String
        Get
            Return mResExternalAgentyIATA
        End Get
        Set(ByVal value As String)
            mResExternalAgentyIATA = Fl.TeststringLen(value, 100)
        End Set
    End Property
#End Region

#Region "Save"
    'Save
    Public Sub SaveD21Reservation()
        ' Insert must run first: it sets mResID from the new row, and every child is stamped with
        ' that key before it saves. Each call inserts again, with no update path, so saving the
        ' same booking twice writes a second booking row with its own children.
        Insert()
        ' Children save one after another in collection order. If one fails part-way, the booking
        ' row and the children saved before it are already written, since these steps are not
        ' wrapped in a transaction here.
        For Each Raum As clsD21Room In mCRooms
            ' Replaces whatever ResID the room held before, so a loaded room saved here points at
            ' the new booking row.
            Raum.ResID = mResID
            ' Rooms are saved first, then guests, then add-ons, then third-party add-ons. All four
            ' loops read mResID, so they must stay after the Insert call.
            Raum.SaveD21Room()
        Next

        ' Guests get only the booking key, the same one the rooms got. Nothing in this loop links
        ' a guest to a particular room.
        For Each Gast As clsD21Guest In mcGuest
            Gast.ResID = mResID
            Gast.SaveD21Guest()
        Next

        ' Add-ons also take only the booking key, so in this code they relate to the booking as a
        ' whole rather than to one room.
        For Each AddOn As clsD21AddOn In mcAddOn
            AddOn.ResID = mResID
            AddOn.SaveAddOn()
        Next

        ' Third-party add-ons are saved last. If an earlier save throws, this loop never runs and
        ' none of them is written.
        For Each TPAddOn As clsD21TPAddOn In mcTPAddOn
            TPAddOn.ResID = mResID
            TPAddOn.SaveTPAddOn()
        Next
    End Sub
#End Region

#Region "Insert"

    'Insert
    Private Sub Insert()
        ' Built fresh on every call, so a repeated save never reuses a statement from an earlier
        ' one.
        Dim MySQL As String
        ' Columns, placeholders and arguments line up by position only. The placeholder kind
        ' follows the value's type: {#} with Integer, {$} with String, {@} with the DateTime, {€}
        ' with Decimal, {!} with Boolean. A new field has to go in at the same position in all
        ' three lists.
        MySQL = "INSERT INTO Reservations (ResiGoResNr,UID,RefUID,PropertyID,Status,StatusString,Typ,TypString,Created,SumTotal,SumRooms,SumAddOns,SumThirdPartyAddOns,CurrencyEnum,CurrencyString,Title,LanguageAsIso6392,Street,ZipCode,City,State,Country,CountryAsIso6392,Phone,Phone2,Mobile,Mobile2,Fax,Fax2,Email,Email2,Url,Url2,CardType,CardTypeString,NumberMasked,ValidUntilMonth,ValidUntilYear,Owner,Comments,ChannelUID,ChannelName,AgentUID,AgentName,OptionsSmokingPreferece,OptionsSmokingPrefereceString,OptionsArrivalTime,OptionsNewsletterSubscribed,ResExternalDataNumber,ResExternalDataRateCode,ResExternalDataUniqueID,ResExternalHasCancellationFees,ResExternalCancellationPeriod,ResExternalCancellationValue,ResExternalCancellationValueType,ResExternalCancellationValueTypeString,ResExternalAgentyIATA) VALUES({#},{#},{#},{#},{#},{$},{#},{$},{@},{€},{€},{€},{€},{#},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{$},{#},{$},{$},{#},{#},{$},{$},{#},{$},{#},{$},{#},{$},{$},{!},{$},{$},{$},{!},{#},{€},{#},{$},{$});"
        ' ImplantSQL receives the template followed by 57 field values, and its result replaces
        ' MySQL. Worked trace: Created is the ninth column, so it pairs with the ninth placeholder
        ' {@} and the ninth argument mCreated. Adding a field after Created in only one list would
        ' shift every later value into the wrong column. The fields are read at call time, so
        ' changes made after a save reach the database only through another save, which writes a
        ' new row.
        MySQL = MyCon.ImplantSQL(MySQL, _
                                 mResiGoResNr, mUID, mRefUID, mPropertyID, mStatus, mStatusString, mTyp, mTypString, mCreated, mSumTotal, mSumRooms, mSumAddOns, mSumThirdPartyAddOns, mCurrency, mCurrencyString, mTitle _
                                 , mLanguageAsIso6392, mStreet, mZipCode, mCity, mState, mCountry, mCountryAsIso6392, mPhone, mPhone2, mMobile, mMobile2, mFax, mFax2, mEmail, mEmail2, mUrl, mUrl2 _
                                 , mCardType, mCardTypeString, mNumberMasked, mValidUntilMonth, mValidUntilYear, mOwner, mComments, mChannelUID, mChannelName, mAgentUID, mAgentName _
                                 , mOptionsSmokingPreferece, mOptionsSmokingPrefereceString, mOptionsArrivalTime, mOptionsNewsletterSubscribed, mResExternalDataNumber, mResExternalDataRateCode, mResExternalDataUniqueID _
                                 , mResExternalHasCancellationFees, mResExternalCancellationPeriod, mResExternalCancellationValue, mResExternalCancellationValueType, mResExternalCancellationValueTypeString, mResExternalAgentyIATA)
        ' The key of the inserted row; the children's ResID is taken from here.
        mResID = MyCon.ExecuteQKey(MySQL)
    End Sub
#End Region

End Class
