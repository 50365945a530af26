Namespace EntityObjects.cfdv3_3
    ''' <summary>One concept (line) of a CFDI 3.3.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteConcepto
        <System.Xml.Serialization.XmlElementAttribute("Impuestos")>
        Public Property Impuestos As ComprobanteConceptoImpuestos
        <System.Xml.Serialization.XmlElementAttribute("InformacionAduanera")>
        Public Property InformacionAduanera As List(Of ComprobanteConceptoInformacionAduanera) = New List(Of ComprobanteConceptoInformacionAduanera)
        <System.Xml.Serialization.XmlAttributeAttribute("ClaveProdServ")>
        Public Property ClaveProdServ As String
        <System.Xml.Serialization.XmlAttributeAttribute("NoIdentificacion")>
        Public Property NoIdentificacion As String
        <System.Xml.Serialization.XmlAttributeAttribute("Cantidad")>
        Public Property Cantidad As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("ClaveUnidad")>
        Public Property ClaveUnidad As String
        <System.Xml.Serialization.XmlAttributeAttribute("Unidad")>
        Public Property Unidad As String
        <System.Xml.Serialization.XmlAttributeAttribute("Descripcion")>
        Public Property Descripcion As String
        <System.Xml.Serialization.XmlAttributeAttribute("ValorUnitario")>
        Public Property ValorUnitario As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("Importe")>
        Public Property Importe As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("Descuento")>
        Public Property Descuento As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property DescuentoSpecified As Boolean
    End Class
End Namespace
