' Defines abstract data classes that XmlSerializer can read and write as SOAP message content in
' the given XML namespace. BaseUpdateableObject holds an integer UID, and DirsObject adds a jagged
' array of Text values on top of it.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.lanlavik.pmsif
    
    ''' <summary>
    ''' XmlInclude lists DirsObject, Text and CreditCard so the serializer can recognise those types
    ''' when a value is declared as this base type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DirsObject)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Text)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreditCard)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public MustInherit Class BaseUpdateableObject
        
        ''' <summary>
        ''' The default is zero until a caller or the deserializer sets it.
        ''' </summary>
        Private uIDField As Integer
        
        Public Property UID() As Integer
            Get
                Return Me.uIDField
            End Get
            Set
                Me.uIDField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Repeats the Text and CreditCard includes, so these types are also known where a value is
    ''' declared as DirsObject.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.3082"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Text)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CreditCard)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.lanlavik.de/")>  _
    Public MustInherit Class DirsObject
        Inherits BaseUpdateableObject
        
        Private textsField()() As Text
        
        ''' <summary>
        ''' The outer level's items are named ArrayOfText, and each inner item at nesting level 1
        ''' keeps its default element name.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfText"),  _
         System.Xml.Serialization.XmlArrayItemAttribute(NestingLevel:=1)>  _
        Public Property Texts() As Text()()
            Get
                Return Me.textsField
            End Get
            Set
                Me.textsField = value
            End Set
        End Property
    End Class
End Namespace
