Namespace EntityObjects.cfdv3_2
    ''' <summary>The receiver of a CFDI 3.2.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteReceptor
        <System.Xml.Serialization.XmlElementAttribute("Domicilio")>
        Public Property Domicilio As t_Ubicacion
        <System.Xml.Serialization.XmlAttributeAttribute("rfc")>
        Public Property rfc As String
        <System.Xml.Serialization.XmlAttributeAttribute("nombre")>
        Public Property nombre As String
    End Class
End Namespace
