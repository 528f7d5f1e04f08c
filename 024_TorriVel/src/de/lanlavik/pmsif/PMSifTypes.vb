Imports System.Xml.Serialization

' The proxy types that the generated proxy names and that its files lack; their shapes follow the
' proxy's and the program's callers (the service description is not at hand).
Namespace de.lanlavik.pmsif

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/"),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReservationRate))>
    Public Class Rate
        ''' <summary>
        ''' The XmlInclude above lets the XmlSerializer read and write a ReservationRate wherever a
        ''' Rate is declared, marked by its xsi:type; RateInfo adds no members, so it carries just
        ''' these three.
        ''' </summary>
        Public Property UID() As Integer
        Public Property Name() As String
        Public Property PricePerPiece() As Double
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Class RateInfo
        Inherits Rate
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/"),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ReservationChannel))>
    Public Class Channel
        ''' <summary>
        ''' As with Rate, the XmlInclude lets a ReservationChannel stand wherever a Channel is
        ''' declared; ReservationChannel adds nothing to this UID and Name.
        ''' </summary>
        Public Property UID() As Integer
        Public Property Name() As String
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Class ReservationChannel
        Inherits Channel
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Class ReservationAgent
        ''' <summary>
        ''' ReservationAgent derives from no other proxy type here, so it carries only this UID and
        ''' Name.
        ''' </summary>
        Public Property UID() As Integer
        Public Property Name() As String
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Class ReservationAddress
        Inherits Address
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Class ReservationThirdPartyAddOn
        ''' <summary>
        ''' An XmlSerializer reads an enum by its member name, so a category name that
        ''' ThirdPartyAddOnTypes lacks makes the whole answer fail to deserialize.
        ''' </summary>
        Public Property Category() As ThirdPartyAddOnTypes
        Public Property Description() As String
        Public Property Price() As Double
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Class RoomContent
        ''' <summary>
        ''' Language likewise holds a member of Languages, written and read by its name.
        ''' </summary>
        Public Property Language() As Languages
        Public Property Description() As String
    End Class

    '''<remarks/>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>
    Public Enum RoomClassification
        ''' <summary>
        ''' With Empty as its only member, the serializer can write and read no text for a
        ''' RoomClassification other than Empty.
        ''' </summary>
        Empty
    End Enum
End Namespace
