Namespace EntityObjects.cfdv3_2
    ''' <summary>The complements of a CFDI 3.2, kept as XML elements.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteComplemento
        <System.Xml.Serialization.XmlAnyElementAttribute()>
        Public Property Any As List(Of System.Xml.XmlElement) = New List(Of System.Xml.XmlElement)
    End Class
End Namespace
