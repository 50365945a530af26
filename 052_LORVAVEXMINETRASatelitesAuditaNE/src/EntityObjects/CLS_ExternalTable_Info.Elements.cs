namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    // The two element classes of the external-table schema that CLS_ExternalTable_Info.cs names and does not
    // hold, with the members of the same schema's classes in Facturak's CLS_ExternalTable_Info_Entity.vb.

    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class CLS_ExternalTable_InfoBindingFieldsField {
        public string FieldName { get; set; }
        public string BindingFieldName { get; set; }
    }

    /// <remarks/>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class CLS_ExternalTable_InfoServerConfig {
        [System.Xml.Serialization.XmlElementAttribute(DataType="int")]
        public int Id { get; set; }
        public string Key { get; set; }
        public string Server { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public string DataBaseName { get; set; }
        public string TableName { get; set; }
        public string CustomField1 { get; set; }
        public string CustomField2 { get; set; }
        public string CustomField3 { get; set; }
    }
}
