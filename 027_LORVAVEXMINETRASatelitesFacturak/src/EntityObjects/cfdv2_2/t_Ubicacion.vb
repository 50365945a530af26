Namespace EntityObjects.cfdv2_2
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Class t_Ubicacion
    End Class
End Namespace
