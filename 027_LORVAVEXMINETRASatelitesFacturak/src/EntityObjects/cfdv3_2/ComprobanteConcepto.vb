Namespace EntityObjects.cfdv3_2
    ''' <summary>One concept (line) of a CFDI 3.2.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteConcepto
        <System.Xml.Serialization.XmlAttributeAttribute("cantidad")>
        Public Property cantidad As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("unidad")>
        Public Property unidad As String
        <System.Xml.Serialization.XmlAttributeAttribute("noIdentificacion")>
        Public Property noIdentificacion As String
        <System.Xml.Serialization.XmlAttributeAttribute("descripcion")>
        Public Property descripcion As String
        <System.Xml.Serialization.XmlAttributeAttribute("valorUnitario")>
        Public Property valorUnitario As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("importe")>
        Public Property importe As Decimal
    End Class
End Namespace
