Namespace EntityObjects.cfdv3_3
    ''' <summary>A CFDI 3.3 (SAT schema cfdv33): its header attributes, issuer, receiver, concepts, taxes, complements and addenda.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.sat.gob.mx/cfd/3"),
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.sat.gob.mx/cfd/3", IsNullable:=False)>
    Public Partial Class Comprobante
        Public Const [Namespace] As String = "http://www.sat.gob.mx/cfd/3"
        Private Shared sSerializer As System.Xml.Serialization.XmlSerializer
        <System.Xml.Serialization.XmlElementAttribute("CfdiRelacionados")>
        Public Property CfdiRelacionados As ComprobanteCfdiRelacionados = New ComprobanteCfdiRelacionados
        <System.Xml.Serialization.XmlElementAttribute("Emisor")>
        Public Property Emisor As ComprobanteEmisor
        <System.Xml.Serialization.XmlElementAttribute("Receptor")>
        Public Property Receptor As ComprobanteReceptor
        <System.Xml.Serialization.XmlArrayAttribute("Conceptos"), System.Xml.Serialization.XmlArrayItemAttribute("Concepto", IsNullable:=False)>
        Public Property Conceptos As List(Of ComprobanteConcepto) = New List(Of ComprobanteConcepto)
        <System.Xml.Serialization.XmlElementAttribute("Impuestos")>
        Public Property Impuestos As ComprobanteImpuestos
        <System.Xml.Serialization.XmlElementAttribute("Complemento")>
        Public Property Complemento As ComprobanteComplemento
        <System.Xml.Serialization.XmlElementAttribute("Addenda")>
        Public Property Addenda As ComprobanteAddenda
        <System.Xml.Serialization.XmlAttributeAttribute("Version")>
        Public Property Version As String
        <System.Xml.Serialization.XmlAttributeAttribute("Serie")>
        Public Property Serie As String
        <System.Xml.Serialization.XmlAttributeAttribute("Folio")>
        Public Property Folio As String
        <System.Xml.Serialization.XmlAttributeAttribute("Fecha")>
        Public Property Fecha As Date
        <System.Xml.Serialization.XmlAttributeAttribute("Sello")>
        Public Property Sello As String
        <System.Xml.Serialization.XmlAttributeAttribute("FormaPago")>
        Public Property FormaPago As String
        <System.Xml.Serialization.XmlAttributeAttribute("NoCertificado")>
        Public Property NoCertificado As String
        <System.Xml.Serialization.XmlAttributeAttribute("Certificado")>
        Public Property Certificado As String
        <System.Xml.Serialization.XmlAttributeAttribute("CondicionesDePago")>
        Public Property CondicionesDePago As String
        <System.Xml.Serialization.XmlAttributeAttribute("SubTotal")>
        Public Property SubTotal As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("Descuento")>
        Public Property Descuento As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property DescuentoSpecified As Boolean
        <System.Xml.Serialization.XmlAttributeAttribute("Moneda")>
        Public Property Moneda As String
        <System.Xml.Serialization.XmlAttributeAttribute("TipoCambio")>
        Public Property TipoCambio As Decimal
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property TipoCambioSpecified As Boolean
        <System.Xml.Serialization.XmlAttributeAttribute("Total")>
        Public Property Total As Decimal
        <System.Xml.Serialization.XmlAttributeAttribute("TipoDeComprobante")>
        Public Property TipoDeComprobante As String
        <System.Xml.Serialization.XmlAttributeAttribute("MetodoPago")>
        Public Property MetodoPago As String
        <System.Xml.Serialization.XmlAttributeAttribute("LugarExpedicion")>
        Public Property LugarExpedicion As String
        <System.Xml.Serialization.XmlAttributeAttribute("Confirmacion")>
        Public Property Confirmacion As String

        ''' <summary>A receipt without related CFDIs reads them empty and writes no element for them.</summary>
        Public Function ShouldSerializeCfdiRelacionados() As Boolean
            Return CfdiRelacionados IsNot Nothing AndAlso (CfdiRelacionados.CfdiRelacionado.Count > 0 OrElse Not String.IsNullOrEmpty(CfdiRelacionados.TipoRelacion))
        End Function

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
