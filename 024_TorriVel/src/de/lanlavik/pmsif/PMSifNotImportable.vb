' Holds the XML-serializable data classes that describe a reservation, and the completion-args
' classes that deliver asynchronous operation results. The data classes are plain field-backed
' property bags with no validation. Values arrive exactly as deserialized, and unset members keep
' their .NET defaults. A Reservation aggregates a ReservationCustomer (which extends
' ReservationGuest), guest and room arrays, sums and the coded enums. Each *CompletedEventArgs
' stores the raw results array handed to its Friend constructor. On read, its Result property
' first rethrows any stored error or cancellation, and only then casts element 0 to the
' operation's return type.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.lanlavik.pmsif
    
    ''' <summary>
    ''' Card data carried as strings and integers exactly as received; nothing here checks that the
    ''' number, the masked number, the CVC or the expiry agree with each other or with CardType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class CreditCard
        
        ''' <summary>
        ''' Defaults to CreditCards.Empty until set.
        ''' </summary>
        Private cardTypeField As CreditCards
        
        ''' <summary>
        ''' Number and NumberMasked are stored independently; setting one never updates the other.
        ''' </summary>
        Private numberField As String
        
        Private numberMaskedField As String
        
        ''' <summary>
        ''' Kept as a String, so leading zeros in the value survive a round trip.
        ''' </summary>
        Private cvcField As String
        
        ''' <summary>
        ''' The month and the year both default to 0 when absent, and no range check is applied, so
        ''' 0 or 13 is accepted as readily as 12.
        ''' </summary>
        Private validUntilMonthField As Integer
        
        Private validUntilYearField As Integer
        
        ''' <summary>
        ''' Free-form holder name; it is not split into parts the way ReservationGuest splits a
        ''' person's name.
        ''' </summary>
        Private ownerField As String
        
        Public Property CardType() As CreditCards
            Get
                Return Me.cardTypeField
            End Get
            Set
                Me.cardTypeField = value
            End Set
        End Property
        
        Public Property Number() As String
            Get
                Return Me.numberField
            End Get
            Set
                Me.numberField = value
            End Set
        End Property
        
        Public Property NumberMasked() As String
            Get
                Return Me.numberMaskedField
            End Get
            Set
                Me.numberMaskedField = value
            End Set
        End Property
        
        Public Property Cvc() As String
            Get
                Return Me.cvcField
            End Get
            Set
                Me.cvcField = value
            End Set
        End Property
        
        Public Property ValidUntilMonth() As Integer
            Get
                Return Me.validUntilMonthField
            End Get
            Set
                Me.validUntilMonthField = value
            End Set
        End Property
        
        Public Property ValidUntilYear() As Integer
            Get
                Return Me.validUntilYearField
            End Get
            Set
                Me.validUntilYearField = value
            End Set
        End Property
        
        Public Property Owner() As String
            Get
                Return Me.ownerField
            End Get
            Set
                Me.ownerField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The XmlInclude lets XmlSerializer accept or emit a ReservationCustomer wherever a
    ''' ReservationGuest is declared, such as in Reservation.Guests, using an xsi:type marker.
    ''' Without it, serializing a customer placed in that array would fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReservationCustomer)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationGuest
        
        ''' <summary>
        ''' Every name part is optional and defaults to Nothing; no part is required or trimmed.
        ''' </summary>
        Private salutationField As String
        
        Private titleField As String
        
        Private foreNameField As String
        
        Private middleNameField As String
        
        Private familyNameField As String
        
        Private companyField As String
        
        ''' <summary>
        ''' Nothing when the guest has no address; code reading Address must check for that before
        ''' dereferencing.
        ''' </summary>
        Private addressField As ReservationAddress
        
        Public Property Salutation() As String
            Get
                Return Me.salutationField
            End Get
            Set
                Me.salutationField = value
            End Set
        End Property
        
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property ForeName() As String
            Get
                Return Me.foreNameField
            End Get
            Set
                Me.foreNameField = value
            End Set
        End Property
        
        Public Property MiddleName() As String
            Get
                Return Me.middleNameField
            End Get
            Set
                Me.middleNameField = value
            End Set
        End Property
        
        Public Property FamilyName() As String
            Get
                Return Me.familyNameField
            End Get
            Set
                Me.familyNameField = value
            End Set
        End Property
        
        Public Property Company() As String
            Get
                Return Me.companyField
            End Get
            Set
                Me.companyField = value
            End Set
        End Property
        
        Public Property Address() As ReservationAddress
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds a language code and a card to the guest fields. Through inheritance it serializes with
    ''' all seven ReservationGuest properties as well.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationCustomer
        Inherits ReservationGuest
        
        ''' <summary>
        ''' Stored as given; there is no check that the text is a valid three-letter code, and it is
        ''' separate from Reservation.LanguageAsIso6392.
        ''' </summary>
        Private languageAsIso6392Field As String
        
        ''' <summary>
        ''' Nothing unless card data was supplied; the CreditCard instance is shared by reference
        ''' with whoever assigned it.
        ''' </summary>
        Private creditCardField As CreditCard
        
        Public Property LanguageAsIso6392() As String
            Get
                Return Me.languageAsIso6392Field
            End Get
            Set
                Me.languageAsIso6392Field = value
            End Set
        End Property
        
        Public Property CreditCard() As CreditCard
            Get
                Return Me.creditCardField
            End Get
            Set
                Me.creditCardField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Four independent Double totals. Nothing here keeps SumTotal equal to SumRooms + SumAddOns +
    ''' SumThirdPartyAddOns, so with 100, 20 and 5 set, SumTotal still reads whatever was assigned
    ''' to it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationSums
        
        ''' <summary>
        ''' Doubles carry binary rounding, so 0.1 + 0.2 gives 0.30000000000000004; compare totals
        ''' with a tolerance rather than with equality.
        ''' </summary>
        Private sumTotalField As Double
        
        Private sumRoomsField As Double
        
        Private sumAddOnsField As Double
        
        Private sumThirdPartyAddOnsField As Double
        
        Public Property SumTotal() As Double
            Get
                Return Me.sumTotalField
            End Get
            Set
                Me.sumTotalField = value
            End Set
        End Property
        
        Public Property SumRooms() As Double
            Get
                Return Me.sumRoomsField
            End Get
            Set
                Me.sumRoomsField = value
            End Set
        End Property
        
        Public Property SumAddOns() As Double
            Get
                Return Me.sumAddOnsField
            End Get
            Set
                Me.sumAddOnsField = value
            End Set
        End Property
        
        Public Property SumThirdPartyAddOns() As Double
            Get
                Return Me.sumThirdPartyAddOnsField
            End Get
            Set
                Me.sumThirdPartyAddOnsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The root object of a booking, returned singly by ReadBooking and as arrays by the bulk
    ''' reads. Each member is independent storage, with no cross-field checks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class Reservation
        
        ''' <summary>
        ''' UID and RefUID default to 0 when not supplied, so 0 cannot be told apart from an unset
        ''' identifier.
        ''' </summary>
        Private uIDField As Integer
        
        Private refUIDField As Integer
        
        ''' <summary>
        ''' The property keeps the name ProptertyID, and that name is also its XML element name, so
        ''' renaming it would break serialization.
        ''' </summary>
        Private proptertyIDField As Integer
        
        ''' <summary>
        ''' Defaults to ReservationStatus.Active because that is member 0.
        ''' </summary>
        Private statusField As ReservationStatus
        
        Private typeField As ReservationTypes
        
        ''' <summary>
        ''' Defaults to Date.MinValue when no value was deserialized.
        ''' </summary>
        Private createdField As Date
        
        Private sumsField As ReservationSums
        
        ''' <summary>
        ''' Defaults to Currencies.EUR (member 0) when the element is absent.
        ''' </summary>
        Private currencyField As Currencies
        
        Private languageAsIso6392Field As String
        
        Private titleField As String
        
        Private customerField As ReservationCustomer
        
        ''' <summary>
        ''' The arrays below start as Nothing, not empty, so callers must check for Nothing before
        ''' iterating.
        ''' </summary>
        Private guestsField() As ReservationGuest
        
        Private commentsField As String
        
        Private channelField As ReservationChannel
        
        Private agentField As ReservationAgent
        
        Private optionsField As ReservationOptions
        
        Private externalDataField As ReservationExternalData
        
        ''' <summary>
        ''' The array of rooms is assigned and returned as the same reference; changing an element
        ''' through the getter changes this reservation.
        ''' </summary>
        Private roomsField() As ReservationRoom
        
        Private addOnsField() As ReservationAddOn
        
        Private thirdPartyAddOnsField() As ReservationThirdPartyAddOn
        
        Public Property UID() As Integer
            Get
                Return Me.uIDField
            End Get
            Set
                Me.uIDField = value
            End Set
        End Property
        
        Public Property RefUID() As Integer
            Get
                Return Me.refUIDField
            End Get
            Set
                Me.refUIDField = value
            End Set
        End Property
        
        Public Property ProptertyID() As Integer
            Get
                Return Me.proptertyIDField
            End Get
            Set
                Me.proptertyIDField = value
            End Set
        End Property
        
        Public Property Status() As ReservationStatus
            Get
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets escape the VB keyword Type; callers write reservation.Type and the XML
        ''' element is named Type.
        ''' </summary>
        Public Property [Type]() As ReservationTypes
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        Public Property Created() As Date
            Get
                Return Me.createdField
            End Get
            Set
                Me.createdField = value
            End Set
        End Property
        
        Public Property Sums() As ReservationSums
            Get
                Return Me.sumsField
            End Get
            Set
                Me.sumsField = value
            End Set
        End Property
        
        Public Property Currency() As Currencies
            Get
                Return Me.currencyField
            End Get
            Set
                Me.currencyField = value
            End Set
        End Property
        
        Public Property LanguageAsIso6392() As String
            Get
                Return Me.languageAsIso6392Field
            End Get
            Set
                Me.languageAsIso6392Field = value
            End Set
        End Property
        
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        Public Property Customer() As ReservationCustomer
            Get
                Return Me.customerField
            End Get
            Set
                Me.customerField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the stored array itself, not a copy, so writes to its elements are visible
        ''' through this reservation.
        ''' </summary>
        Public Property Guests() As ReservationGuest()
            Get
                Return Me.guestsField
            End Get
            Set
                Me.guestsField = value
            End Set
        End Property
        
        Public Property Comments() As String
            Get
                Return Me.commentsField
            End Get
            Set
                Me.commentsField = value
            End Set
        End Property
        
        Public Property Channel() As ReservationChannel
            Get
                Return Me.channelField
            End Get
            Set
                Me.channelField = value
            End Set
        End Property
        
        Public Property Agent() As ReservationAgent
            Get
                Return Me.agentField
            End Get
            Set
                Me.agentField = value
            End Set
        End Property
        
        Public Property Options() As ReservationOptions
            Get
                Return Me.optionsField
            End Get
            Set
                Me.optionsField = value
            End Set
        End Property
        
        Public Property ExternalData() As ReservationExternalData
            Get
                Return Me.externalDataField
            End Get
            Set
                Me.externalDataField = value
            End Set
        End Property
        
        Public Property Rooms() As ReservationRoom()
            Get
                Return Me.roomsField
            End Get
            Set
                Me.roomsField = value
            End Set
        End Property
        
        Public Property AddOns() As ReservationAddOn()
            Get
                Return Me.addOnsField
            End Get
            Set
                Me.addOnsField = value
            End Set
        End Property
        
        Public Property ThirdPartyAddOns() As ReservationThirdPartyAddOn()
            Get
                Return Me.thirdPartyAddOnsField
            End Get
            Set
                Me.thirdPartyAddOnsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries the outcome of an asynchronous CommitBookings call to
    ''' CommitBookingsCompletedEventHandler subscribers. Error, Cancelled and UserState come from
    ''' the base class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CommitBookingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The operation's raw return values; only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly builds these args. The array reference is kept as
        ''' passed, without a copy.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' When Error is set, this throws a TargetInvocationException that wraps it; when
                ' Cancelled is True, it throws an InvalidOperationException. The cast below
                ' therefore runs only for a successful call.
                Me.RaiseExceptionIfNecessary
                ' For results {True}, this returns True. If results(0) is Nothing, the VB
                ' conversion to Boolean yields False, which reads the same as a reported failure.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same contract as CommitBookingsCompletedEventArgs, but tied to the WithStatus operation and
    ''' its handler delegate.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CommitBookingsWithStatusCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' Accessing Result on a failed or cancelled call throws here; check e.Error and
                ' e.Cancelled first to avoid that exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the single Reservation read by an asynchronous ReadBooking call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReadBookingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Reservation
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast on a reference type passes Nothing through unchanged, so a reply with
                ' no reservation yields Nothing rather than an exception. Any other element type
                ' makes it throw InvalidCastException.
                Return CType(Me.results(0),Reservation)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the Reservation array for a date-range read. The array may be Nothing or empty, and
    ''' callers must handle both cases.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReadBookingsInDateSpanCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Reservation()
            Get
                Me.RaiseExceptionIfNecessary
                ' The array is returned by reference; each access to Result yields the same
                ' instance, not a fresh copy.
                Return CType(Me.results(0),Reservation())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the Reservation array from a pending-bookings read. Its shape and error handling
    ''' match the date-span args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReadPendingBookingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Reservation()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Reservation())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the RateInfo array returned by an asynchronous ReadRates call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReadRatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As RateInfo()
            Get
                Me.RaiseExceptionIfNecessary
                ' The stored-error check precedes the cast, so a faulted call surfaces its own
                ' exception rather than a cast error on an empty results slot.
                Return CType(Me.results(0),RateInfo())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the Room array returned by an asynchronous ReadRooms call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ReadRoomsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Room()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Room())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the Boolean outcome of a single-day rate write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class WriteDayRateDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing in results(0) converts to False, so a missing value cannot be told
                ' apart from a False reply.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the Boolean outcome of a date-span rate write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class WriteDateSpanRateDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the Boolean outcome of the extended date-span rate write; it differs from the plain
    ''' variant only in which handler delegate uses it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class WriteDateSpanRateDetailsExtendedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                ' As in every args class here, reading Result on a cancelled call throws
                ' InvalidOperationException instead of returning a value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
End Namespace
