Namespace EntityObjects.cfdv2_2
    ''' <summary>Kind of receipt (income, expense, transfer).</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Enum ComprobanteTipoDeComprobante
        ingreso
        egreso
        traslado
    End Enum
End Namespace
