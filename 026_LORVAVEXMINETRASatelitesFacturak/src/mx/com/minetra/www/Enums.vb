' Defines three Integer-backed enums that XmlSerializer writes in the tempuri.org namespace, each
' with two members valued 0 and 1.
Namespace mx.com.minetra.www

    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Enum eClientType As Integer
        ''' <summary>
        ''' XmlSerializer writes the member name, such as Reseller, rather than 1, so renaming a
        ''' member changes the XML text.
        ''' </summary>
        Normal = 0
        Reseller = 1
    End Enum

    <System.SerializableAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Enum eStatus As Integer
        ''' <summary>
        ''' Active is 0, so an eStatus field that is never set reads as Active.
        ''' </summary>
        Active = 0
        Expired = 1
    End Enum

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.3761.0")>
    Public Enum eType As Integer
        Demo = 0
        Definitive = 1
    End Enum
End Namespace
