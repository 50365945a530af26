Namespace EntityObjects.XMLPelriVia
    ''' <summary>One invoice of the interface file (element Comprobante, no namespace).</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)>
    Public Class Comprobante
    End Class
End Namespace
