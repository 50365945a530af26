' Holds the data of one CFDI record as the web service exchanges it: XmlSerializer writes each
' public read/write property as an element in the namespace given by XmlType and reads replies
' back the same way. Every property is a plain get/set over a private field with no checks,
' conversion or change notification, so whatever the caller or the reply sets is exactly what is
' sent.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.3062.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://tempuri.org/")>  _
    Public Class CLS_CFDIInfo

        ''' <summary>
        ''' String fields start as Nothing, and XmlSerializer leaves Nothing members out of the XML
        ''' it writes, so an unset Rfc or name simply doesn't appear in the message.
        ''' </summary>
        Private emisorRfcField As String

        Private emisorRazonSocialField As String

        Private receptorRfcField As String

        Private receptorRazonSocialField As String

        Private serieField As String

        ''' <summary>
        ''' Folio is a value type, so it is always written; an unset folio goes out as 0 rather than
        ''' as a missing element.
        ''' </summary>
        Private folioField As Integer

        Private tipoComprobanteField As String

        ''' <summary>
        ''' Reads as Date.MinValue when never set, and that value is still written; the Date's Kind
        ''' decides whether a time zone offset appears in the xs:dateTime text.
        ''' </summary>
        Private fechaTimbradoField As Date

        Private uUIDField As String

        ''' <summary>
        ''' Subtotal, Iva and Total are independent Decimal fields; nothing here derives Total from
        ''' the other two, so a caller sending 100, 16 and 116 has to set all three.
        ''' </summary>
        Private subtotalField As Decimal

        Private ivaField As Decimal

        Private totalField As Decimal

        ''' <summary>
        ''' Holds XML as ordinary text; when the object is serialized the markup is escaped into
        ''' element content, for example &lt; becomes &amp;lt;, and is unescaped again on read.
        ''' </summary>
        Private cFDXMLField As String

        ''' <summary>
        ''' IdLicencia and IdProyecto are Long, so they can hold values beyond the Integer range
        ''' that Folio is limited to.
        ''' </summary>
        Private idLicenciaField As Long

        Private idProyectoField As Long

        Public Property EmisorRfc() As String
            Get
                Return Me.emisorRfcField
            End Get
            Set
                Me.emisorRfcField = value
            End Set
        End Property

        Public Property EmisorRazonSocial() As String
            Get
                Return Me.emisorRazonSocialField
            End Get
            Set
                Me.emisorRazonSocialField = value
            End Set
        End Property

        Public Property ReceptorRfc() As String
            Get
                Return Me.receptorRfcField
            End Get
            Set
                Me.receptorRfcField = value
            End Set
        End Property

        Public Property ReceptorRazonSocial() As String
            Get
                Return Me.receptorRazonSocialField
            End Get
            Set
                Me.receptorRazonSocialField = value
            End Set
        End Property

        Public Property Serie() As String
            Get
                Return Me.serieField
            End Get
            Set
                Me.serieField = value
            End Set
        End Property

        Public Property Folio() As Integer
            Get
                Return Me.folioField
            End Get
            Set
                Me.folioField = value
            End Set
        End Property

        Public Property TipoComprobante() As String
            Get
                Return Me.tipoComprobanteField
            End Get
            Set
                Me.tipoComprobanteField = value
            End Set
        End Property

        Public Property FechaTimbrado() As Date
            Get
                Return Me.fechaTimbradoField
            End Get
            Set
                Me.fechaTimbradoField = value
            End Set
        End Property

        Public Property UUID() As String
            Get
                Return Me.uUIDField
            End Get
            Set
                Me.uUIDField = value
            End Set
        End Property

        Public Property Subtotal() As Decimal
            Get
                Return Me.subtotalField
            End Get
            Set
                Me.subtotalField = value
            End Set
        End Property

        Public Property Iva() As Decimal
            Get
                Return Me.ivaField
            End Get
            Set
                Me.ivaField = value
            End Set
        End Property

        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property

        Public Property CFDXML() As String
            Get
                Return Me.cFDXMLField
            End Get
            Set
                Me.cFDXMLField = value
            End Set
        End Property

        Public Property IdLicencia() As Long
            Get
                Return Me.idLicenciaField
            End Get
            Set
                Me.idLicenciaField = value
            End Set
        End Property

        Public Property IdProyecto() As Long
            Get
                Return Me.idProyectoField
            End Get
            Set
                Me.idProyectoField = value
            End Set
        End Property
    End Class

End Namespace
