Namespace EntityObjects.cfdv3_3
    ''' <summary>One related CFDI, by its UUID.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteCfdiRelacionadosCfdiRelacionado
        <System.Xml.Serialization.XmlAttributeAttribute("UUID")>
        Public Property UUID As String
    End Class
End Namespace
