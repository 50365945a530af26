Namespace EntityObjects.cfdv3_2
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3")>
    Public Enum ComprobanteImpuestosRetencionImpuesto
        ISR
        IVA
    End Enum
End Namespace
