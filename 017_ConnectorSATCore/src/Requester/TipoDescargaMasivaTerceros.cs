namespace ConnectorSATCore.Requester
{
    [System.SerializableAttribute()]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.4084.0")]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace=@"http://DescargaMasivaTerceros.sat.gob.mx")]
public enum TipoDescargaMasivaTerceros {
        
        Metadata,
        
        CFDI,
    }
}
