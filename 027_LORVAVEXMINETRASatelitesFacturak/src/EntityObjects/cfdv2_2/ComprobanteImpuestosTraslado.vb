Namespace EntityObjects.cfdv2_2
    ''' <summary>One transferred tax of a CFD 2.2.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Partial Class ComprobanteImpuestosTraslado
        <System.Xml.Serialization.XmlAttributeAttribute("impuesto")>
        Public Property impuesto As ComprobanteImpuestosTrasladoImpuesto
        <System.Xml.Serialization.XmlAttributeAttribute("tasa")>
        Public Property tasa As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("importe")>
        Public Property importe As Decimal
    End Class
End Namespace
