Namespace EntityObjects.cfdRetencionV1
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/esquemas/retencionpago/1")>
    Public Enum RetencionesReceptorNacionalidad
        Nacional
        Extranjero
    End Enum
End Namespace
