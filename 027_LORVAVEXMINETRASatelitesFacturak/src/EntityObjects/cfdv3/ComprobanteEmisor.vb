Namespace EntityObjects.cfdv3
    ''' <summary>The issuer of a CFDI 3.0: rfc and nombre as attributes, its fiscal and issuing addresses as elements.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteEmisor
        <System.Xml.Serialization.XmlElementAttribute("DomicilioFiscal")>
        Public Property DomicilioFiscal As t_UbicacionFiscal
        <System.Xml.Serialization.XmlElementAttribute("ExpedidoEn")>
        Public Property ExpedidoEn As t_Ubicacion
        <System.Xml.Serialization.XmlAttributeAttribute("rfc")>
        Public Property rfc As String
        <System.Xml.Serialization.XmlAttributeAttribute("nombre")>
        Public Property nombre As String
    End Class
End Namespace
