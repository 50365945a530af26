Namespace EntityObjects.cfdv3_3
    ''' <summary>The taxes of a CFDI 3.3: withheld and transferred, with their totals.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteImpuestos
        <System.Xml.Serialization.XmlArrayAttribute("Retenciones"), System.Xml.Serialization.XmlArrayItemAttribute("Retencion", IsNullable:=False)>
        Public Property Retenciones As List(Of ComprobanteImpuestosRetencion) = New List(Of ComprobanteImpuestosRetencion)
        <System.Xml.Serialization.XmlArrayAttribute("Traslados"), System.Xml.Serialization.XmlArrayItemAttribute("Traslado", IsNullable:=False)>
        Public Property Traslados As List(Of ComprobanteImpuestosTraslado) = New List(Of ComprobanteImpuestosTraslado)
        <System.Xml.Serialization.XmlAttributeAttribute("TotalImpuestosRetenidos")>
        Public Property TotalImpuestosRetenidos As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property TotalImpuestosRetenidosSpecified As Boolean
        <System.Xml.Serialization.XmlAttributeAttribute("TotalImpuestosTrasladados")>
        Public Property TotalImpuestosTrasladados As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property TotalImpuestosTrasladadosSpecified As Boolean
    End Class
End Namespace
