Namespace EntityObjects.cfdv3_2
    ''' <summary>One transferred tax of a CFDI 3.2.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteImpuestosTraslado
        <System.Xml.Serialization.XmlAttributeAttribute("impuesto")>
        Public Property impuesto As ComprobanteImpuestosTrasladoImpuesto
        <System.Xml.Serialization.XmlAttributeAttribute("tasa")>
        Public Property tasa As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("importe")>
        Public Property importe As Decimal
    End Class
End Namespace
