Namespace EntityObjects.cfdv3_3
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Enum c_TipoFactor
        Tasa
        Cuota
        Exento
    End Enum
End Namespace
