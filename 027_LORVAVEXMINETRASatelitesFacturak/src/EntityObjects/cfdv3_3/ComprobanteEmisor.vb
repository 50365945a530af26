Namespace EntityObjects.cfdv3_3
    ''' <summary>The issuer of a CFDI 3.3.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteEmisor
        <System.Xml.Serialization.XmlAttributeAttribute("Rfc")>
        Public Property Rfc As String
        <System.Xml.Serialization.XmlAttributeAttribute("Nombre")>
        Public Property Nombre As String
        <System.Xml.Serialization.XmlAttributeAttribute("RegimenFiscal")>
        Public Property RegimenFiscal As String
    End Class
End Namespace
