using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace CFDlibSerializer.Entities.Cfd40
{
    /// <summary>
    /// A CFDI 4.0 read from its XML (namespace http://www.sat.gob.mx/cfd/4), written from AuditaNETCore's SAT loader,
    /// which reads the issuer's and receiver's RFC and the complements' elements; the 3.2 and 3.3 readers it uses are
    /// eFacturasCore's EntityObjects.cfdv3_2 and cfdv3_3.
    /// </summary>
    [XmlRoot("Comprobante", Namespace = Serializer.V40.Namespace)]
    public class Comprobante
    {
        [XmlElement("Emisor")]
        public ComprobanteEmisor Emisor { get; set; }

        [XmlElement("Receptor")]
        public ComprobanteReceptor Receptor { get; set; }

        [XmlElement("Complemento")]
        public ComprobanteComplemento Complemento { get; set; }
    }

    public class ComprobanteEmisor
    {
        [XmlAttribute]
        public string Rfc { get; set; }
    }

    public class ComprobanteReceptor
    {
        [XmlAttribute]
        public string Rfc { get; set; }
    }

    public class ComprobanteComplemento
    {
        [XmlAnyElement]
        public XmlElement[] Any { get; set; }
    }
}

namespace CFDlibSerializer.Serializer
{
    /// <summary>Reads a CFDI 4.0 file into CFDlibSerializer.Entities.Cfd40.Comprobante.</summary>
    public static class V40
    {
        public const string Namespace = "http://www.sat.gob.mx/cfd/4";

        public static Entities.Cfd40.Comprobante DeserializeFromFile(string FileName)
        {
            using (var reader = new StreamReader(FileName))
                return (Entities.Cfd40.Comprobante)new XmlSerializer(typeof(Entities.Cfd40.Comprobante)).Deserialize(reader);
        }
    }
}
