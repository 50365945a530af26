Namespace EntityObjects.cfdv2
    ''' <summary>An address (SAT t_Ubicacion).</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Partial Class t_Ubicacion
        <System.Xml.Serialization.XmlAttributeAttribute("calle")>
        Public Property calle As String
        <System.Xml.Serialization.XmlAttributeAttribute("noExterior")>
        Public Property noExterior As String
        <System.Xml.Serialization.XmlAttributeAttribute("noInterior")>
        Public Property noInterior As String
        <System.Xml.Serialization.XmlAttributeAttribute("colonia")>
        Public Property colonia As String
        <System.Xml.Serialization.XmlAttributeAttribute("localidad")>
        Public Property localidad As String
        <System.Xml.Serialization.XmlAttributeAttribute("referencia")>
        Public Property referencia As String
        <System.Xml.Serialization.XmlAttributeAttribute("municipio")>
        Public Property municipio As String
        <System.Xml.Serialization.XmlAttributeAttribute("estado")>
        Public Property estado As String
        <System.Xml.Serialization.XmlAttributeAttribute("pais")>
        Public Property pais As String
        <System.Xml.Serialization.XmlAttributeAttribute("codigoPostal")>
        Public Property codigoPostal As String
    End Class
End Namespace
