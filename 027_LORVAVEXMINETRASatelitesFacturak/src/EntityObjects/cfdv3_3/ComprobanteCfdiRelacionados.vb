Namespace EntityObjects.cfdv3_3
    ''' <summary>The CFDIs a CFDI 3.3 relates to, and how.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Partial Class ComprobanteCfdiRelacionados
        <System.Xml.Serialization.XmlElementAttribute("CfdiRelacionado")>
        Public Property CfdiRelacionado As List(Of ComprobanteCfdiRelacionadosCfdiRelacionado) = New List(Of ComprobanteCfdiRelacionadosCfdiRelacionado)
        <System.Xml.Serialization.XmlAttributeAttribute("TipoRelacion")>
        Public Property TipoRelacion As String
    End Class
End Namespace
