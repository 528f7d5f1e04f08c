' Defines the XML data classes that a SOAP web service client sends and receives: a credentials
' header, availability and rate records by day or by date span, reservation rooms with their
' nights and rates, add-ons, addresses, images and guest options. Each class adds only private
' fields behind plain Get/Set properties, so XmlSerializer writes exactly what a caller assigns
' and reads back exactly what arrives. Nesting sets the shape of the XML: ReservationRoom holds
' ReservationNight entries, each ReservationNight holds ReservationRate entries, and
' ReservationExternalData points to an agent that points to a ReservationAddress. The XmlInclude
' attributes on Night, Room and Address let a member typed as the base class carry the derived
' class. Specified flags and nullable members decide which optional elements appear.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.lanlavik.pmsif
    
    ''' <summary>
    ''' Holds credentials for the caller and for the target property, sent in the SOAP envelope's
    ''' header because the class derives from SoapHeader. XmlRoot gives it a root element in the
    ''' service namespace so it can be serialised on its own inside the header block. IsNullable
    ''' false means no xsi:nil root element is written for it. DebuggerStepThrough makes the
    ''' debugger step over these accessors, so breakpoints inside them are skipped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.lanlavik.de/", IsNullable:=false)>  _
    Public Class AccessHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        Private providerNameField As String
        
        Private providerPasswordField As String
        
        ''' <summary>
        ''' PropertyID is an Integer, so the element is always written; a header whose PropertyID
        ''' was never set sends 0, not an absent element.
        ''' </summary>
        Private propertyIDField As Integer
        
        Private propertyPasswordField As String
        
        ''' <summary>
        ''' Backing store for AnyAttr: attributes on the header element that map to no other member.
        ''' </summary>
        Private anyAttrField() As System.Xml.XmlAttribute
        
        Public Property ProviderName() As String
            Get
                Return Me.providerNameField
            End Get
            Set
                Me.providerNameField = value
            End Set
        End Property
        
        Public Property ProviderPassword() As String
            Get
                Return Me.providerPasswordField
            End Get
            Set
                Me.providerPasswordField = value
            End Set
        End Property
        
        Public Property PropertyID() As Integer
            Get
                Return Me.propertyIDField
            End Get
            Set
                Me.propertyIDField = value
            End Set
        End Property
        
        Public Property PropertyPassword() As String
            Get
                Return Me.propertyPasswordField
            End Get
            Set
                Me.propertyPasswordField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAnyAttribute makes the serializer put every attribute of the header element that no
        ''' other member claims into this array when reading, and write the array's entries back as
        ''' attributes when writing. Extra attributes therefore survive a round trip instead of
        ''' being dropped. A Nothing array writes no extra attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>  _
        Public Property AnyAttr() As System.Xml.XmlAttribute()
            Get
                Return Me.anyAttrField
            End Get
            Set
                Me.anyAttrField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the price and stay restrictions for one occupancy level, used as the element type of
    ''' DateSpanRateDetailExtended.RateDetails. This lets a single date span list several entries,
    ''' each keyed by its Occupancy. Serializable also permits runtime serialisation of the object,
    ''' separate from the XML mapping.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class RateDetail
        
        ''' <summary>
        ''' Occupancy is a plain Integer, so unlike the other four members it can't be absent: it is
        ''' always written, as 0 when never set.
        ''' </summary>
        Private occupancyField As Integer
        
        Private priceField As System.Nullable(Of Double)
        
        Private minStayField As System.Nullable(Of Integer)
        
        Private cTAField As System.Nullable(Of Boolean)
        
        Private cTDField As System.Nullable(Of Boolean)
        
        Public Property Occupancy() As Integer
            Get
                Return Me.occupancyField
            End Get
            Set
                Me.occupancyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable true on a Nullable member makes a Nothing value serialise as an empty element
        ''' marked xsi:nil instead of being omitted, so the element is present in every case. The
        ''' same rule holds for MinStay, CTA and CTD below.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Price() As System.Nullable(Of Double)
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MinStay() As System.Nullable(Of Integer)
            Get
                Return Me.minStayField
            End Get
            Set
                Me.minStayField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CTA() As System.Nullable(Of Boolean)
            Get
                Return Me.cTAField
            End Get
            Set
                Me.cTAField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CTD() As System.Nullable(Of Boolean)
            Get
                Return Me.cTDField
            End Get
            Set
                Me.cTDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds availability for a From to Until range plus a list of RateDetail entries, one per
    ''' occupancy level. DateSpanRateDetail, by contrast, carries one flat price and restriction set
    ''' for the same kind of range.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class DateSpanRateDetailExtended
        
        ''' <summary>
        ''' From and Until are non-nullable Date values, so both are always written. An unset one
        ''' goes out as the minimum DateTime value. The time part and the Kind of the value also
        ''' travel in the xs:dateTime text, so a Local value carries an offset and an Unspecified
        ''' one does not.
        ''' </summary>
        Private fromField As Date
        
        Private untilField As Date
        
        ''' <summary>
        ''' Available follows the nil rule: Nothing is written as an xsi:nil element rather than
        ''' left out.
        ''' </summary>
        Private availableField As System.Nullable(Of Integer)
        
        ''' <summary>
        ''' With no XmlArray attribute, the serializer wraps the array in a RateDetails element with
        ''' one RateDetail child per entry. A Nothing array writes no element, while an empty array
        ''' writes an empty wrapper. When reading, an absent element leaves the property Nothing.
        ''' </summary>
        Private rateDetailsField() As RateDetail
        
        Public Property From() As Date
            Get
                Return Me.fromField
            End Get
            Set
                Me.fromField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The square brackets escape the VB keyword Until; the XML element name stays Until.
        ''' </summary>
        Public Property [Until]() As Date
            Get
                Return Me.untilField
            End Get
            Set
                Me.untilField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Available() As System.Nullable(Of Integer)
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        Public Property RateDetails() As RateDetail()
            Get
                Return Me.rateDetailsField
            End Get
            Set
                Me.rateDetailsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The flat variant: one availability, price and restriction set applies across the whole From
    ''' to Until range. Each nullable member follows the same xsi:nil rule as RateDetail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class DateSpanRateDetail
        
        Private fromField As Date
        
        Private untilField As Date
        
        Private availableField As System.Nullable(Of Integer)
        
        Private priceField As System.Nullable(Of Double)
        
        Private minStayField As System.Nullable(Of Integer)
        
        Private cTAField As System.Nullable(Of Boolean)
        
        Private cTDField As System.Nullable(Of Boolean)
        
        Public Property From() As Date
            Get
                Return Me.fromField
            End Get
            Set
                Me.fromField = value
            End Set
        End Property
        
        Public Property [Until]() As Date
            Get
                Return Me.untilField
            End Get
            Set
                Me.untilField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Available() As System.Nullable(Of Integer)
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Price here is a single value for the whole span. Per-occupancy prices for a range need
        ''' DateSpanRateDetailExtended instead.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Price() As System.Nullable(Of Double)
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MinStay() As System.Nullable(Of Integer)
            Get
                Return Me.minStayField
            End Get
            Set
                Me.minStayField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CTA() As System.Nullable(Of Boolean)
            Get
                Return Me.cTAField
            End Get
            Set
                Me.cTAField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CTD() As System.Nullable(Of Boolean)
            Get
                Return Me.cTDField
            End Get
            Set
                Me.cTDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The single-day form of DateSpanRateDetail: one Date replaces the From and Until pair. Each
    ''' of the five nullable members is written as xsi:nil when it is Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class DayRateDetail
        
        Private dateField As Date
        
        Private availableField As System.Nullable(Of Integer)
        
        Private priceField As System.Nullable(Of Double)
        
        Private minStayField As System.Nullable(Of Integer)
        
        Private cTAField As System.Nullable(Of Boolean)
        
        Private cTDField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' The square brackets escape the VB keyword Date, which is also the property's type; the
        ''' XML element is named Date.
        ''' </summary>
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Available() As System.Nullable(Of Integer)
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Price() As System.Nullable(Of Double)
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MinStay() As System.Nullable(Of Integer)
            Get
                Return Me.minStayField
            End Get
            Set
                Me.minStayField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CTA() As System.Nullable(Of Boolean)
            Get
                Return Me.cTAField
            End Get
            Set
                Me.cTAField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property CTD() As System.Nullable(Of Boolean)
            Get
                Return Me.cTDField
            End Get
            Set
                Me.cTDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds an add-on booked with a reservation: an identifier, a category, a name, two selection
    ''' counts, two prices and an optional date.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationAddOn
        
        Private uIDField As Integer
        
        ''' <summary>
        ''' Category is an enum value type and is always written. An unset value is 0, which the
        ''' serializer can write only if the enum defines a member for it.
        ''' </summary>
        Private categoryField As AddOnCategories
        
        Private nameField As String
        
        ''' <summary>
        ''' PrimarySelected and SecondarySelected are Integers, always written and 0 when never set.
        ''' </summary>
        Private primarySelectedField As Integer
        
        Private secondarySelectedField As Integer
        
        ''' <summary>
        ''' PricePerPiece and Price are independent fields. Nothing here computes one from the other
        ''' or from the selection counts, so a caller that changes a count must update Price itself.
        ''' </summary>
        Private pricePerPieceField As Double
        
        Private priceField As Double
        
        ''' <summary>
        ''' Date combines both optional-element rules. The serializer writes the element only when
        ''' DateSpecified is True, and a Nothing value then appears as xsi:nil.
        ''' </summary>
        Private dateField As System.Nullable(Of Date)
        
        ''' <summary>
        ''' Starts as False, so Date is left out of the XML until a caller sets DateSpecified. When
        ''' reading, the serializer sets it to True if the element is present.
        ''' </summary>
        Private dateFieldSpecified As Boolean
        
        Public Property UID() As Integer
            Get
                Return Me.uIDField
            End Get
            Set
                Me.uIDField = value
            End Set
        End Property
        
        Public Property Category() As AddOnCategories
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property PrimarySelected() As Integer
            Get
                Return Me.primarySelectedField
            End Get
            Set
                Me.primarySelectedField = value
            End Set
        End Property
        
        Public Property SecondarySelected() As Integer
            Get
                Return Me.secondarySelectedField
            End Get
            Set
                Me.secondarySelectedField = value
            End Set
        End Property
        
        Public Property PricePerPiece() As Double
            Get
                Return Me.pricePerPieceField
            End Get
            Set
                Me.pricePerPieceField = value
            End Set
        End Property
        
        Public Property Price() As Double
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property [Date]() As System.Nullable(Of Date)
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer still consults it because
        ''' its name follows the MemberSpecified pattern for Date.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateSpecified() As Boolean
            Get
                Return Me.dateFieldSpecified
            End Get
            Set
                Me.dateFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one rate line inside a ReservationNight: a code, a quantity, a person count, a price
    ''' and optional age bounds, added to the members inherited from Rate. The serializer writes the
    ''' inherited members first, then these in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationRate
        Inherits Rate
        
        ''' <summary>
        ''' Code is a String, so a Nothing value leaves the element out entirely.
        ''' </summary>
        Private codeField As String
        
        Private quantityField As Integer
        
        Private numberOfPersonsField As Integer
        
        ''' <summary>
        ''' Price is a non-nullable Double and is written as 0 when unset. Nothing here multiplies
        ''' it by Quantity or NumberOfPersons.
        ''' </summary>
        Private priceField As Double
        
        ''' <summary>
        ''' MinAge is written only when MinAgeSpecified is True. For example, setting MinAge to 12
        ''' without setting MinAgeSpecified to True sends no MinAge element, and the receiving side
        ''' then sees no minimum age.
        ''' </summary>
        Private minAgeField As Integer
        
        Private minAgeFieldSpecified As Boolean
        
        ''' <summary>
        ''' MaxAge pairs with MaxAgeSpecified in the same way, so both bounds can be sent, either
        ''' one alone, or neither. Nothing here checks that MinAge is at most MaxAge.
        ''' </summary>
        Private maxAgeField As Integer
        
        Private maxAgeFieldSpecified As Boolean
        
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        Public Property Quantity() As Integer
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
            End Set
        End Property
        
        Public Property NumberOfPersons() As Integer
            Get
                Return Me.numberOfPersonsField
            End Get
            Set
                Me.numberOfPersonsField = value
            End Set
        End Property
        
        Public Property Price() As Double
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property
        
        Public Property MinAge() As Integer
            Get
                Return Me.minAgeField
            End Get
            Set
                Me.minAgeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML, while its name still ties it to MinAge for the
        ''' serializer; MaxAgeSpecified below works the same way for MaxAge.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MinAgeSpecified() As Boolean
            Get
                Return Me.minAgeFieldSpecified
            End Get
            Set
                Me.minAgeFieldSpecified = value
            End Set
        End Property
        
        Public Property MaxAge() As Integer
            Get
                Return Me.maxAgeField
            End Get
            Set
                Me.maxAgeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property MaxAgeSpecified() As Boolean
            Get
                Return Me.maxAgeFieldSpecified
            End Get
            Set
                Me.maxAgeFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The base for a single dated night. XmlInclude registers ReservationNight, so a member typed
    ''' as Night can hold a ReservationNight. The serializer marks such an instance with an xsi:type
    ''' attribute and reads it back as the derived class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReservationNight))>  _
    Public Class Night
        
        ''' <summary>
        ''' A non-nullable Date, always written; an unset night carries the minimum DateTime value.
        ''' </summary>
        Private dateField As Date
        
        Public Property [Date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one night of a reservation with its rates. The inherited Date is written before Rates
    ''' because base-class members come first.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationNight
        Inherits Night
        
        ''' <summary>
        ''' Serialised as a Rates wrapper element with one ReservationRate child per entry; a night
        ''' whose array is Nothing carries no Rates element.
        ''' </summary>
        Private ratesField() As ReservationRate
        
        Public Property Rates() As ReservationRate()
            Get
                Return Me.ratesField
            End Get
            Set
                Me.ratesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one piece of content tagged with its language. Image.Name holds an array of these, so
    ''' an image name can come in several languages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class Text
        
        ''' <summary>
        ''' Language is a value-type enum, so it is always written. If left unset it holds 0, which
        ''' the serializer can write only if the enum defines a member for that value.
        ''' </summary>
        Private languageField As Languages
        
        ''' <summary>
        ''' Content is a String and is omitted when it is Nothing.
        ''' </summary>
        Private contentField As String
        
        Public Property Language() As Languages
            Get
                Return Me.languageField
            End Get
            Set
                Me.languageField = value
            End Set
        End Property
        
        Public Property Content() As String
            Get
                Return Me.contentField
            End Get
            Set
                Me.contentField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes one picture: a multilingual name, several path and URL strings, a category,
    ''' optional pixel dimensions, a type and a standard flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class Image
        
        Private uIDField As Integer
        
        ''' <summary>
        ''' Serialised as a Name wrapper element with one Text child per entry.
        ''' </summary>
        Private nameField() As Text
        
        Private urlField As String
        
        ''' <summary>
        ''' The three sized paths, the original path, Url, HttpUrl and HttpsUrl are all independent
        ''' strings. None is derived from another here, so each must be set separately, and a
        ''' Nothing one is simply omitted.
        ''' </summary>
        Private path225x169Field As String
        
        Private path130x96Field As String
        
        Private path400x300Field As String
        
        Private pathOriginalField As String
        
        Private categoryField As PictureCategories
        
        ''' <summary>
        ''' Width and Height are nullable, and each goes out as xsi:nil when it is Nothing.
        ''' </summary>
        Private widthField As System.Nullable(Of Integer)
        
        Private heightField As System.Nullable(Of Integer)
        
        Private typeField As ImageTypes
        
        Private httpUrlField As String
        
        Private httpsUrlField As String
        
        ''' <summary>
        ''' IsStandard is a Boolean that is always written, as False by default. Nothing here keeps
        ''' it True on at most one image in an array.
        ''' </summary>
        Private isStandardField As Boolean
        
        Public Property UID() As Integer
            Get
                Return Me.uIDField
            End Get
            Set
                Me.uIDField = value
            End Set
        End Property
        
        Public Property Name() As Text()
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
        
        Public Property Path225x169() As String
            Get
                Return Me.path225x169Field
            End Get
            Set
                Me.path225x169Field = value
            End Set
        End Property
        
        Public Property Path130x96() As String
            Get
                Return Me.path130x96Field
            End Get
            Set
                Me.path130x96Field = value
            End Set
        End Property
        
        Public Property Path400x300() As String
            Get
                Return Me.path400x300Field
            End Get
            Set
                Me.path400x300Field = value
            End Set
        End Property
        
        Public Property PathOriginal() As String
            Get
                Return Me.pathOriginalField
            End Get
            Set
                Me.pathOriginalField = value
            End Set
        End Property
        
        Public Property Category() As PictureCategories
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Width() As System.Nullable(Of Integer)
            Get
                Return Me.widthField
            End Get
            Set
                Me.widthField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Height() As System.Nullable(Of Integer)
            Get
                Return Me.heightField
            End Get
            Set
                Me.heightField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The square brackets escape the VB keyword Type; the element name remains Type, and as an
        ''' enum it is always written.
        ''' </summary>
        Public Property [Type]() As ImageTypes
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        Public Property HttpUrl() As String
            Get
                Return Me.httpUrlField
            End Get
            Set
                Me.httpUrlField = value
            End Set
        End Property
        
        Public Property HttpsUrl() As String
            Get
                Return Me.httpsUrlField
            End Get
            Set
                Me.httpsUrlField = value
            End Set
        End Property
        
        Public Property IsStandard() As Boolean
            Get
                Return Me.isStandardField
            End Get
            Set
                Me.isStandardField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes a room type: identifiers, content and image arrays, a category, names, a code,
    ''' occupancy, price bounds, a classification and optional occupancy limits. XmlInclude lets a
    ''' Room-typed member carry a ReservationRoom, marked with xsi:type in the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReservationRoom))>  _
    Public Class Room
        
        ''' <summary>
        ''' RoomID and UID are two separate Integers. Nothing here links them, so neither can be
        ''' assumed to mirror the other.
        ''' </summary>
        Private roomIDField As Integer
        
        ''' <summary>
        ''' Content and Images each serialise as a wrapper element with one child per entry, and are
        ''' omitted when Nothing.
        ''' </summary>
        Private contentField() As RoomContent
        
        Private imagesField() As Image
        
        Private uIDField As Integer
        
        Private categoryField As RoomCategories
        
        Private nameField As String
        
        Private systemNameField As String
        
        Private pMSCodeField As String
        
        ''' <summary>
        ''' Occupancy is always written. MinOccupancy and MaxOccupancy are nullable and go out as
        ''' xsi:nil when not known.
        ''' </summary>
        Private occupancyField As Integer
        
        ''' <summary>
        ''' MinPrice and MaxPrice are stored as given. No check keeps MinPrice at or below MaxPrice,
        ''' and both are written as 0 when unset.
        ''' </summary>
        Private minPriceField As Double
        
        Private maxPriceField As Double
        
        Private classificationField As RoomClassification
        
        Private minOccupancyField As System.Nullable(Of Integer)
        
        Private maxOccupancyField As System.Nullable(Of Integer)
        
        Public Property RoomID() As Integer
            Get
                Return Me.roomIDField
            End Get
            Set
                Me.roomIDField = value
            End Set
        End Property
        
        Public Property Content() As RoomContent()
            Get
                Return Me.contentField
            End Get
            Set
                Me.contentField = value
            End Set
        End Property
        
        Public Property Images() As Image()
            Get
                Return Me.imagesField
            End Get
            Set
                Me.imagesField = value
            End Set
        End Property
        
        Public Property UID() As Integer
            Get
                Return Me.uIDField
            End Get
            Set
                Me.uIDField = value
            End Set
        End Property
        
        Public Property Category() As RoomCategories
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property SystemName() As String
            Get
                Return Me.systemNameField
            End Get
            Set
                Me.systemNameField = value
            End Set
        End Property
        
        Public Property PMSCode() As String
            Get
                Return Me.pMSCodeField
            End Get
            Set
                Me.pMSCodeField = value
            End Set
        End Property
        
        Public Property Occupancy() As Integer
            Get
                Return Me.occupancyField
            End Get
            Set
                Me.occupancyField = value
            End Set
        End Property
        
        Public Property MinPrice() As Double
            Get
                Return Me.minPriceField
            End Get
            Set
                Me.minPriceField = value
            End Set
        End Property
        
        Public Property MaxPrice() As Double
            Get
                Return Me.maxPriceField
            End Get
            Set
                Me.maxPriceField = value
            End Set
        End Property
        
        Public Property Classification() As RoomClassification
            Get
                Return Me.classificationField
            End Get
            Set
                Me.classificationField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MinOccupancy() As System.Nullable(Of Integer)
            Get
                Return Me.minOccupancyField
            End Get
            Set
                Me.minOccupancyField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property MaxOccupancy() As System.Nullable(Of Integer)
            Get
                Return Me.maxOccupancyField
            End Get
            Set
                Me.maxOccupancyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A room as booked: Room's members followed by the nights of the stay. Walking from
    ''' ReservationRoom to its ReservationNight entries and on to their ReservationRate entries
    ''' gives the rates for each night.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationRoom
        Inherits Room
        
        ''' <summary>
        ''' Serialised as a Nights wrapper with one ReservationNight child each, written after all
        ''' inherited Room members.
        ''' </summary>
        Private nightsField() As ReservationNight
        
        Public Property Nights() As ReservationNight()
            Get
                Return Me.nightsField
            End Get
            Set
                Me.nightsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds agency details for ReservationExternalData: two identifying strings and an address.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationExternalAgent
        
        ''' <summary>
        ''' IATA and TravelAgent are Strings, omitted from the XML when Nothing.
        ''' </summary>
        Private iATAField As String
        
        Private travelAgentField As String
        
        ''' <summary>
        ''' This member is typed as the derived ReservationAddress, so a plain Address instance
        ''' cannot be stored here. Address's XmlInclude covers the opposite case, where an
        ''' Address-typed member holds a ReservationAddress.
        ''' </summary>
        Private addressField As ReservationAddress
        
        Public Property IATA() As String
            Get
                Return Me.iATAField
            End Get
            Set
                Me.iATAField = value
            End Set
        End Property
        
        Public Property TravelAgent() As String
            Get
                Return Me.travelAgentField
            End Get
            Set
                Me.travelAgentField = value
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
    ''' Holds contact and postal data. Every member is a String, so any of them may be Nothing and
    ''' is then left out of the XML. XmlInclude registers ReservationAddress, so an Address-typed
    ''' member can carry one with an xsi:type marker.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReservationAddress))>  _
    Public Class Address
        
        Private streetField As String
        
        Private zipCodeField As String
        
        Private cityField As String
        
        Private stateField As String
        
        Private countryField As String
        
        ''' <summary>
        ''' CountryAsIso3662 and Country are kept apart, and nothing here derives one from the
        ''' other, so both need setting when a receiver expects both.
        ''' </summary>
        Private countryAsIso3662Field As String
        
        ''' <summary>
        ''' Each contact kind has a first and a second member. The second is just another string;
        ''' nothing here falls back to it when the first is empty.
        ''' </summary>
        Private phoneField As String
        
        Private phone2Field As String
        
        Private mobileField As String
        
        Private mobile2Field As String
        
        Private faxField As String
        
        Private fax2Field As String
        
        Private emailField As String
        
        Private email2Field As String
        
        Private urlField As String
        
        Private url2Field As String
        
        Public Property Street() As String
            Get
                Return Me.streetField
            End Get
            Set
                Me.streetField = value
            End Set
        End Property
        
        Public Property ZipCode() As String
            Get
                Return Me.zipCodeField
            End Get
            Set
                Me.zipCodeField = value
            End Set
        End Property
        
        Public Property City() As String
            Get
                Return Me.cityField
            End Get
            Set
                Me.cityField = value
            End Set
        End Property
        
        Public Property State() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property
        
        Public Property Country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
            End Set
        End Property
        
        Public Property CountryAsIso3662() As String
            Get
                Return Me.countryAsIso3662Field
            End Get
            Set
                Me.countryAsIso3662Field = value
            End Set
        End Property
        
        Public Property Phone() As String
            Get
                Return Me.phoneField
            End Get
            Set
                Me.phoneField = value
            End Set
        End Property
        
        Public Property Phone2() As String
            Get
                Return Me.phone2Field
            End Get
            Set
                Me.phone2Field = value
            End Set
        End Property
        
        Public Property Mobile() As String
            Get
                Return Me.mobileField
            End Get
            Set
                Me.mobileField = value
            End Set
        End Property
        
        Public Property Mobile2() As String
            Get
                Return Me.mobile2Field
            End Get
            Set
                Me.mobile2Field = value
            End Set
        End Property
        
        Public Property Fax() As String
            Get
                Return Me.faxField
            End Get
            Set
                Me.faxField = value
            End Set
        End Property
        
        Public Property Fax2() As String
            Get
                Return Me.fax2Field
            End Get
            Set
                Me.fax2Field = value
            End Set
        End Property
        
        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property
        
        Public Property Email2() As String
            Get
                Return Me.email2Field
            End Get
            Set
                Me.email2Field = value
            End Set
        End Property
        
        Public Property Url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
            End Set
        End Property
        
        Public Property Url2() As String
            Get
                Return Me.url2Field
            End Get
            Set
                Me.url2Field = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds external reference data for a reservation: identifying strings, a rate code,
    ''' cancellation terms and an optional agency.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationExternalData
        
        ''' <summary>
        ''' Number, RateCode and UniqueID are Strings, each omitted when Nothing.
        ''' </summary>
        Private numberField As String
        
        Private rateCodeField As String
        
        Private uniqueIDField As String
        
        ''' <summary>
        ''' HasCancellationFees, CancellationPeriod, CancellationValue and CancellationValueType are
        ''' value types, so all four are always written. Nothing here clears or hides the other
        ''' three when the flag is False.
        ''' </summary>
        Private hasCancellationFeesField As Boolean
        
        Private cancellationPeriodField As Integer
        
        Private cancellationValueField As Double
        
        ''' <summary>
        ''' CancellationValueType is an enum holding 0 when unset, which the serializer can write
        ''' only if the enum defines that value.
        ''' </summary>
        Private cancellationValueTypeField As ValueTypes
        
        ''' <summary>
        ''' A Nothing agency leaves the Agency element out; when set, its Address nests inside it.
        ''' </summary>
        Private agencyField As ReservationExternalAgent
        
        Public Property Number() As String
            Get
                Return Me.numberField
            End Get
            Set
                Me.numberField = value
            End Set
        End Property
        
        Public Property RateCode() As String
            Get
                Return Me.rateCodeField
            End Get
            Set
                Me.rateCodeField = value
            End Set
        End Property
        
        Public Property UniqueID() As String
            Get
                Return Me.uniqueIDField
            End Get
            Set
                Me.uniqueIDField = value
            End Set
        End Property
        
        Public Property HasCancellationFees() As Boolean
            Get
                Return Me.hasCancellationFeesField
            End Get
            Set
                Me.hasCancellationFeesField = value
            End Set
        End Property
        
        Public Property CancellationPeriod() As Integer
            Get
                Return Me.cancellationPeriodField
            End Get
            Set
                Me.cancellationPeriodField = value
            End Set
        End Property
        
        Public Property CancellationValue() As Double
            Get
                Return Me.cancellationValueField
            End Get
            Set
                Me.cancellationValueField = value
            End Set
        End Property
        
        Public Property CancellationValueType() As ValueTypes
            Get
                Return Me.cancellationValueTypeField
            End Get
            Set
                Me.cancellationValueTypeField = value
            End Set
        End Property
        
        Public Property Agency() As ReservationExternalAgent
            Get
                Return Me.agencyField
            End Get
            Set
                Me.agencyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds guest preferences for a reservation: two optional enum choices guarded by Specified
    ''' flags, a free-text arrival time and a newsletter flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public Class ReservationOptions
        
        ''' <summary>
        ''' SmokingPreference is written only when SmokingPreferenceSpecified is True. Because an
        ''' enum can't be Nothing, that flag is how this class expresses that no preference was
        ''' given. For example, setting SmokingPreference alone leaves the flag False, and the
        ''' element is dropped.
        ''' </summary>
        Private smokingPreferenceField As SmokingPreference
        
        Private smokingPreferenceFieldSpecified As Boolean
        
        ''' <summary>
        ''' TravelReason pairs with TravelReasonSpecified in the same way, and the serializer sets
        ''' that flag to True when it reads the element.
        ''' </summary>
        Private travelReasonField As TravelReason
        
        Private travelReasonFieldSpecified As Boolean
        
        ''' <summary>
        ''' ArrivalTime is a String, not a Date, so its format is whatever the caller puts in;
        ''' nothing here parses or checks it.
        ''' </summary>
        Private arrivalTimeField As String
        
        ''' <summary>
        ''' NewsletterSubscribed has no Specified flag, so it is always written, as False by
        ''' default.
        ''' </summary>
        Private newsletterSubscribedField As Boolean
        
        Public Property SmokingPreference() As SmokingPreference
            Get
                Return Me.smokingPreferenceField
            End Get
            Set
                Me.smokingPreferenceField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag out of the XML, while its name ties it to SmokingPreference;
        ''' TravelReasonSpecified below works the same way.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property SmokingPreferenceSpecified() As Boolean
            Get
                Return Me.smokingPreferenceFieldSpecified
            End Get
            Set
                Me.smokingPreferenceFieldSpecified = value
            End Set
        End Property
        
        Public Property TravelReason() As TravelReason
            Get
                Return Me.travelReasonField
            End Get
            Set
                Me.travelReasonField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TravelReasonSpecified() As Boolean
            Get
                Return Me.travelReasonFieldSpecified
            End Get
            Set
                Me.travelReasonFieldSpecified = value
            End Set
        End Property
        
        Public Property ArrivalTime() As String
            Get
                Return Me.arrivalTimeField
            End Get
            Set
                Me.arrivalTimeField = value
            End Set
        End Property
        
        Public Property NewsletterSubscribed() As Boolean
            Get
                Return Me.newsletterSubscribedField
            End Get
            Set
                Me.newsletterSubscribedField = value
            End Set
        End Property
    End Class
    
End Namespace
