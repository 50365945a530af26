' The licence service's header and data types that LicenseSoapClient sends and receives and that
' were missing from this reference (the service's contract, as CoreFoundation's client has it).
Namespace mx.com.minetra.www

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://tempuri.org/", IsNullable:=False)>
    Public Class AuthSoapHd
        Inherits System.Web.Services.Protocols.SoapHeader

        Public Property UserName As String
        Public Property Password As String
        <System.Xml.Serialization.XmlAnyAttributeAttribute()>
        Public Property AnyAttr As System.Xml.XmlAttribute()
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class CLS_ClientInfo
        Public Property Id As Integer
        Public Property Code As String
        Public Property Name As String
        Public Property Address As String
        Public Property Email As String
        Public Property Password As String
        Public Property Comments As String
        Public Property CreationDate As Date
        Public Property ParentId As Integer
        Public Property ClientType As eClientType
        Public Property PhoneNumber As String
    End Class

    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>
    Public Class CLS_LicenseInfo
        Public Property Id As Integer
        Public Property SerialKey As String
        Public Property ClientId As Integer
        Public Property CreationDate As Date
        Public Property ExpirationDate As Date
        Public Property MaximumProjects As Integer
        Public Property MaximumUsers As Integer
        Public Property Status As eStatus
        Public Property VerificationDate As Date
        Public Property LicenseType As eType
        Public Property LicenseKey As String
        Public Property HasNeverBeenUsed As Boolean
        Public Property SecurityCode As String
        Public Property Email As String
        Public Property SecretQuestion As String
        Public Property SecretAnswer As String
        Public Property IsLibrary As Boolean
        Public Property LibraryName As String
        Public Property Comment As String
        Public Property IsMaster As Boolean
        Public Property ClientType As eClientType
    End Class

End Namespace
