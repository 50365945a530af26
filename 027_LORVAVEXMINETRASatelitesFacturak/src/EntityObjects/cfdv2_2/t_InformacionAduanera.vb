Namespace EntityObjects.cfdv2_2
    ''' <summary>Customs information of an imported good.</summary>
    <System.SerializableAttribute(),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.sat.gob.mx/cfd/2")>
    Public Partial Class t_InformacionAduanera
        <System.Xml.Serialization.XmlAttributeAttribute("numero")>
        Public Property numero As String
        <System.Xml.Serialization.XmlAttributeAttribute("fecha")>
        Public Property fecha As Date
        <System.Xml.Serialization.XmlAttributeAttribute("aduana")>
        Public Property aduana As String
    End Class
End Namespace
