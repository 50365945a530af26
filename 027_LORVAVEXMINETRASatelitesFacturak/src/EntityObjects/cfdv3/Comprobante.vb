Namespace EntityObjects.cfdv3
    ''' <summary>A CFDI 3.0 (SAT schema cfdv3).</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)>
    Public Partial Class Comprobante
        Public Const [Namespace] As String = "http://www.sat.gob.mx/cfd/3"
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        <System.Xml.Serialization.XmlElementAttribute("Emisor")>
        Public Property Emisor As ComprobanteEmisor
        <System.Xml.Serialization.XmlElementAttribute("Receptor")>
        Public Property Receptor As ComprobanteReceptor
        <System.Xml.Serialization.XmlElementAttribute("Complemento")>
        Public Property Complemento As ComprobanteComplemento
        <System.Xml.Serialization.XmlElementAttribute("Addenda")>
        Public Property Addenda As ComprobanteAddenda
        <System.Xml.Serialization.XmlAttributeAttribute("version")>
        Public Property version As String
        <System.Xml.Serialization.XmlAttributeAttribute("serie")>
        Public Property serie As String
        <System.Xml.Serialization.XmlAttributeAttribute("folio")>
        Public Property folio As String
        <System.Xml.Serialization.XmlAttributeAttribute("fecha")>
        Public Property fecha As Date
        <System.Xml.Serialization.XmlAttributeAttribute("sello")>
        Public Property sello As String
        <System.Xml.Serialization.XmlAttributeAttribute("formaDePago")>
        Public Property formaDePago As String
        <System.Xml.Serialization.XmlAttributeAttribute("noCertificado")>
        Public Property noCertificado As String
        <System.Xml.Serialization.XmlAttributeAttribute("certificado")>
        Public Property certificado As String
        <System.Xml.Serialization.XmlAttributeAttribute("condicionesDePago")>
        Public Property condicionesDePago As String
        <System.Xml.Serialization.XmlAttributeAttribute("subTotal")>
        Public Property subTotal As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("descuento")>
        Public Property descuento As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property descuentoSpecified As Boolean
        <System.Xml.Serialization.XmlAttributeAttribute("motivoDescuento")>
        Public Property motivoDescuento As String
        <System.Xml.Serialization.XmlAttributeAttribute("TipoCambio")>
        Public Property TipoCambio As String
        <System.Xml.Serialization.XmlAttributeAttribute("Moneda")>
        Public Property Moneda As String
        <System.Xml.Serialization.XmlAttributeAttribute("total")>
        Public Property total As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("tipoDeComprobante")>
        Public Property tipoDeComprobante As ComprobanteTipoDeComprobante
        <System.Xml.Serialization.XmlAttributeAttribute("metodoDePago")>
        Public Property metodoDePago As String
        <System.Xml.Serialization.XmlAttributeAttribute("LugarExpedicion")>
        Public Property LugarExpedicion As String
        <System.Xml.Serialization.XmlAttributeAttribute("NumCtaPago")>
        Public Property NumCtaPago As String

        Private Shared ReadOnly Property Serializer As System.Xml.Serialization.XmlSerializer
            Get
                If sSerializer Is Nothing Then sSerializer = New System.Xml.Serialization.XmlSerializer(GetType(Comprobante))
                Return sSerializer
            End Get
        End Property

        ''' <summary>The receipt in this XML text.</summary>
        Public Shared Function Deserialize(ByVal xml As String) As Comprobante
            Using reader As New System.IO.StringReader(xml)
                Return CType(Serializer.Deserialize(System.Xml.XmlReader.Create(reader)), Comprobante)
            End Using
        End Function

        ''' <summary>The receipt in this XML file.</summary>
        Public Shared Function LoadFromFile(ByVal fileName As String) As Comprobante
            Return Deserialize(System.IO.File.ReadAllText(fileName))
        End Function

        ''' <summary>The receipt as XML text.</summary>
        Public Overridable Function Serialize() As String
            Using writer As New System.IO.StringWriter()
                Serializer.Serialize(writer, Me)
                Return writer.ToString()
            End Using
        End Function'
    End Class
End Namespace
