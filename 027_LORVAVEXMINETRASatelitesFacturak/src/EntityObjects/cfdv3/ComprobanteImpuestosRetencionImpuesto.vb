Namespace EntityObjects.cfdv3
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Enum ComprobanteImpuestosRetencionImpuesto
        ISR
        IVA
    End Enum
End Namespace
