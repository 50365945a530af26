using System.Collections.Generic;
using System.Xml.Serialization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// The SAT's chart of accounts of the electronic accounting, version 1.3 (the XML that AuditaNET's electronic-accounting
    /// download brings), written from its reader (CLS_SATContabilidadElectronica), which deserializes it and saves its accounts.
    /// </summary>
    public class CLS_CatalogoCuentas_v1_3_Info
    {
        public const string Namespace = "http://www.sat.gob.mx/esquemas/ContabilidadE/1_3/CatalogoCuentas";

        [XmlRoot("Catalogo", Namespace = Namespace)]
        public class Catalogo
        {
            [XmlElement("Ctas")]
            public List<Ctas> Ctas { get; set; }
            [XmlAttribute] public string Version { get; set; }
            [XmlAttribute] public string RFC { get; set; }
            [XmlAttribute] public string Mes { get; set; }
            [XmlAttribute] public int Anio { get; set; }
            [XmlAttribute] public string Sello { get; set; }
            [XmlAttribute("noCertificado")] public string NoCertificado { get; set; }
            [XmlAttribute] public string Certificado { get; set; }
        }

        public class Ctas
        {
            [XmlAttribute] public string CodAgrup { get; set; }
            [XmlAttribute] public string NumCta { get; set; }
            [XmlAttribute] public string Desc { get; set; }
            [XmlAttribute] public string SubCtaDe { get; set; }
            [XmlAttribute] public int Nivel { get; set; }
            [XmlAttribute] public string Natur { get; set; }
        }
    }
}
