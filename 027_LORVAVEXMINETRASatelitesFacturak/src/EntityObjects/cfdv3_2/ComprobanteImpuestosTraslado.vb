Namespace EntityObjects.cfdv3_2
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Class ComprobanteImpuestosTraslado
    End Class
End Namespace
