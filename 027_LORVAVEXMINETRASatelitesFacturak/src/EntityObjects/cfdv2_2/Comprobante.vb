Namespace EntityObjects.cfdv2_2
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2", IsNullable:=False)>
    Public Class Comprobante
    End Class
End Namespace
