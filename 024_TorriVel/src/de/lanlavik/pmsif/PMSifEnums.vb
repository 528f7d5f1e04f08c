' Declares the callback signatures that the asynchronous web service operations use to report
' completion, and the enumerations that the exchanged data types use for their coded fields. Each
' handler delegate receives a matching completion-args type that unpacks the operation's result,
' except ResetReadBookings, whose handler receives only the base completion args. XmlSerializer
' writes these enum values by member name. Renaming a member therefore changes the XML that is
' sent, and an incoming name with no matching member makes deserialization fail. Each enum's first
' member has the underlying value 0, so any field of that type that is never set, or is absent
' from the XML, reads as that member.
Imports System.Xml.Serialization

Namespace de.lanlavik.pmsif
    
    ''' <summary>
    ''' Handler for the CommitBookings completion event; e.Result holds the Boolean the operation
    ''' returned, read through CommitBookingsCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CommitBookingsCompletedEventHandler(ByVal sender As Object, ByVal e As CommitBookingsCompletedEventArgs)
    
    ''' <summary>
    ''' Same shape as the CommitBookings handler, but it is bound to the WithStatus operation and
    ''' its own args type, so the two events cannot share a handler without a cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub CommitBookingsWithStatusCompletedEventHandler(ByVal sender As Object, ByVal e As CommitBookingsWithStatusCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack a single Reservation; that value is Nothing when the reply carried
    ''' no reservation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ReadBookingCompletedEventHandler(ByVal sender As Object, ByVal e As ReadBookingCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack an array of Reservation for the requested date range.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ReadBookingsInDateSpanCompletedEventHandler(ByVal sender As Object, ByVal e As ReadBookingsInDateSpanCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack an array of Reservation; its signature matches the date-span
    ''' handler, but each binds its own args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ReadPendingBookingsCompletedEventHandler(ByVal sender As Object, ByVal e As ReadPendingBookingsCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack an array of RateInfo.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ReadRatesCompletedEventHandler(ByVal sender As Object, ByVal e As ReadRatesCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack an array of Room.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ReadRoomsCompletedEventHandler(ByVal sender As Object, ByVal e As ReadRoomsCompletedEventArgs)
    
    ''' <summary>
    ''' Uses the base AsyncCompletedEventArgs, so a handler sees only Error, Cancelled and UserState
    ''' and has no Result to read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub ResetReadBookingsCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack the Boolean returned by the date-span rate write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub WriteDateSpanRateDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As WriteDateSpanRateDetailsCompletedEventArgs)
    
    ''' <summary>
    ''' Handler for the extended date-span rate write; its args expose the same Boolean Result as
    ''' the plain variant.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub WriteDateSpanRateDetailsExtendedCompletedEventHandler(ByVal sender As Object, ByVal e As WriteDateSpanRateDetailsExtendedCompletedEventArgs)
    
    ''' <summary>
    ''' Handler whose args unpack the Boolean returned by the single-day rate write.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0")>  _
    Public Delegate Sub WriteDayRateDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As WriteDayRateDetailsCompletedEventArgs)
    
    ''' <summary>
    ''' Members take the values 0 to 9 in declaration order, so Empty (0) is what an unset field
    ''' reads as.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum AddOnCategories
        Empty
        Included
        IncludedByRequest
        IncludedInPackage
        PerDay
        PerPiece
        PerDayAndPiece
        Mandatory
        PerPersonAndStay
        PerHour
    End Enum
    
    ''' <summary>
    ''' Empty comes first, so a CreditCard whose CardType was never assigned reports Empty rather
    ''' than an actual card type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum CreditCards
        Empty
        Visa
        MasterCard
        Amex
        DinersClub
        JCB
        CarteBlanche
        JapanCredit
        DiscoverCard
        Maestro
        BankCard
        AustralianBankCard
        ChinaUnionPay
        DirectBill
        EuroCard
        Dankort
    End Enum
    
    ''' <summary>
    ''' EUR is member 0, so a Reservation whose Currency is never set or is missing from the XML
    ''' reads as EUR. New codes go at the end to keep the numeric values of existing members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum Currencies
        EUR
        USD
        GBP
        CHF
        HUF
        SEK
        CZK
        THB
        VND
        HKD
        SGD
        MYR
        BHD
        RUB
        AED
        INR
        PLN
        HRK
        NOK
        AZN
        ZAR
        CVE
        AFN
        ALL
        AMD
        ARS
        AUD
        BAM
        BDT
        BGN
        BND
        BOB
        BRL
        BWP
        BYR
        BZD
        CAD
        CLP
        CNY
        COP
        CRC
        DKK
        DOP
        DZD
        EGP
        ERN
        ETB
        GEL
        GTQ
        HNL
        IDR
        ILS
        IQD
        IRR
        ISK
        JMD
        JOD
        JPY
        KES
        KGS
        KHR
        KRW
        KWD
        KZT
        LAK
        LBP
        LKR
        LTL
        LVL
        LYD
        MAD
        MKD
        MNT
        MOP
        MVR
        MXN
        NGN
        NIO
        NPR
        NZD
        OMR
        PAB
        PEN
        PHP
        PKR
        PYG
        QAR
        RON
        RSD
        RWF
        SAR
        SYP
        TJS
        TMT
        TND
        ''' <summary>
        ''' The brackets only escape the VB keyword; the member is still named TRY, and that is the
        ''' text written to the XML.
        ''' </summary>
        [TRY]
        TTD
        TWD
        UAH
        UYU
        UZS
        VEF
        XCD
        XOF
        YER
    End Enum
    
    ''' <summary>
    ''' No neutral member exists, so an unset field of this type reads as Main.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum ImageTypes
        Main
        Rooms
        Wellness
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum Languages
        ''' <summary>
        ''' All is member 0 and Undefined is member 1, so an unset field reads as All, not
        ''' Undefined.
        ''' </summary>
        All
        Undefined
        German
        English
        Finnish
        French
        Greek
        Italian
        Polish
        Russian
        Spanish
        Dutch
        Croatian
        Swedish
        Portuguese
        Turkish
        Thai
        Vietnamese
        Chinese
        Slovenian
        Hungarian
        Danish
        Arabic
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum PictureCategories
        ''' <summary>
        ''' None is member 0, so an unset picture category reads as None.
        ''' </summary>
        None
        House
        Room
        Restaurant
        Wellness
        Conference
        Outside
        Landscape
        Inside
        Sport
        City
        Employees
        Approach
        Package
        Panorama
        Logo
        ''' <summary>
        ''' The escape is needed because Event is a VB keyword; the serialized name stays Event.
        ''' </summary>
        [Event]
        Jobs
        Groups
        Receipts
        OfficeTutorial
        Homepage
        Facility
        Other
        AddOns
        RoomFloorPlan
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum ReservationStatus
        ''' <summary>
        ''' Active is member 0, so a Reservation deserialized without a Status element reads as
        ''' Active.
        ''' </summary>
        Active
        Cancelled
        NoShow
        Modified
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum ReservationTypes
        ''' <summary>
        ''' Normal is member 0 and is what a Reservation's Type defaults to.
        ''' </summary>
        Normal
        External
        Package
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum RoomCategories
        ''' <summary>
        ''' Empty is member 0. The member spelled Appartment must keep that exact spelling, because
        ''' the name is what is serialized.
        ''' </summary>
        Empty
        SingleRoom
        DoubleRoom
        SharedRoom
        Appartment
        Suite
        Lodge
        ConferenceRoom
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum SmokingPreference
        ''' <summary>
        ''' None is member 0, which keeps an unset preference apart from an explicit NonSmoking.
        ''' </summary>
        None
        NonSmoking
        Smoking
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum ThirdPartyAddOnTypes
        ''' <summary>
        ''' No neutral member exists, so an unset field of this type reads as RITicket.
        ''' </summary>
        RITicket
        ElviaHotelCancellation
        HanseMerkur
        HeidelpayCCPreAuthorize
        HeidelpayCCPayment
        HeidelpayBankPayment
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum TravelReason
        ''' <summary>
        ''' The lowercase member names are the exact text exchanged in XML; recasing them would
        ''' change the wire values.
        ''' </summary>
        unknown
        personal
        business
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Enum ValueTypes
        ''' <summary>
        ''' None is member 0; the other members select how a value is to be applied, and nothing in
        ''' these files interprets them.
        ''' </summary>
        None
        Absolute
        Relative
        AbsoluteOnlyIfLessOrEqual
        Subtractive
        SubtractiveMinimumZero
        AbsolutePerPerson
        AbsolutePerRoom
        CpaAbsolute
        CpaRelative
    End Enum
End Namespace
