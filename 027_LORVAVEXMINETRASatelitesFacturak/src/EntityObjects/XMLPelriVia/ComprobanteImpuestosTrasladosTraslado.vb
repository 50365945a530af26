Namespace EntityObjects.XMLPelriVia
    ''' <summary>One transferred tax of an invoice of the interface file.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class ComprobanteImpuestosTrasladosTraslado
    End Class
End Namespace
