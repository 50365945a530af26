using System.Collections.Generic;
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

        // the header, concepts, taxes and relations that the loader's 4.0 books (master, header, lines, taxes) read
        [XmlAttribute] public string Version { get; set; }
        [XmlAttribute] public string Serie { get; set; }
        [XmlAttribute] public string Folio { get; set; }
        [XmlAttribute] public string FormaPago { get; set; }
        [XmlAttribute] public string NoCertificado { get; set; }
        [XmlAttribute] public string CondicionesDePago { get; set; }
        [XmlAttribute] public decimal SubTotal { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public string Moneda { get; set; }
        [XmlAttribute] public decimal TipoCambio { get; set; }
        [XmlAttribute] public decimal Total { get; set; }
        [XmlAttribute] public string TipoDeComprobante { get; set; }
        [XmlAttribute] public string Exportacion { get; set; }
        [XmlAttribute] public string MetodoPago { get; set; }
        [XmlAttribute] public string LugarExpedicion { get; set; }
        [XmlAttribute] public string Confirmacion { get; set; }

        [XmlElement("InformacionGlobal")]
        public ComprobanteInformacionGlobal InformacionGlobal { get; set; }

        [XmlElement("CfdiRelacionados")]
        public List<ComprobanteCfdiRelacionados> CfdiRelacionados { get; set; } = new List<ComprobanteCfdiRelacionados>();

        [XmlArray("Conceptos"), XmlArrayItem("Concepto")]
        public List<ComprobanteConcepto> Conceptos { get; set; } = new List<ComprobanteConcepto>();

        [XmlElement("Impuestos")]
        public ComprobanteImpuestos Impuestos { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteInformacionGlobal
    {
        [XmlAttribute] public string Periodicidad { get; set; }
        [XmlAttribute] public string Meses { get; set; }
        [XmlAttribute] public string Año { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteCfdiRelacionados
    {
        [XmlAttribute] public string TipoRelacion { get; set; }

        [XmlElement("CfdiRelacionado")]
        public List<ComprobanteCfdiRelacionadosCfdiRelacionado> CfdiRelacionado { get; set; } = new List<ComprobanteCfdiRelacionadosCfdiRelacionado>();
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteCfdiRelacionadosCfdiRelacionado
    {
        [XmlAttribute] public string UUID { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteConcepto
    {
        [XmlAttribute] public string ClaveProdServ { get; set; }
        [XmlAttribute] public string NoIdentificacion { get; set; }
        [XmlAttribute] public decimal Cantidad { get; set; }
        [XmlAttribute] public string ClaveUnidad { get; set; }
        [XmlAttribute] public string Unidad { get; set; }
        [XmlAttribute] public string Descripcion { get; set; }
        [XmlAttribute] public decimal ValorUnitario { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
        [XmlAttribute] public decimal Descuento { get; set; }
        [XmlAttribute] public string ObjetoImp { get; set; }

        [XmlElement("Impuestos")]
        public ComprobanteConceptoImpuestos Impuestos { get; set; }

        [XmlElement("ACuentaTerceros")]
        public ComprobanteConceptoACuentaTerceros ACuentaTerceros { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteConceptoImpuestos
    {
        [XmlArray("Traslados"), XmlArrayItem("Traslado")]
        public List<ComprobanteConceptoImpuestosTraslado> Traslados { get; set; } = new List<ComprobanteConceptoImpuestosTraslado>();

        [XmlArray("Retenciones"), XmlArrayItem("Retencion")]
        public List<ComprobanteConceptoImpuestosRetencion> Retenciones { get; set; } = new List<ComprobanteConceptoImpuestosRetencion>();
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteConceptoImpuestosTraslado
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteConceptoImpuestosRetencion
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteConceptoACuentaTerceros
    {
        [XmlAttribute] public string RfcACuentaTerceros { get; set; }
        [XmlAttribute] public string NombreACuentaTerceros { get; set; }
        [XmlAttribute] public string RegimenFiscalACuentaTerceros { get; set; }
        [XmlAttribute] public string DomicilioFiscalACuentaTerceros { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteImpuestos
    {
        [XmlAttribute] public decimal TotalImpuestosRetenidos { get; set; }
        [XmlAttribute] public decimal TotalImpuestosTrasladados { get; set; }

        [XmlArray("Retenciones"), XmlArrayItem("Retencion")]
        public List<ComprobanteImpuestosRetencion> Retenciones { get; set; } = new List<ComprobanteImpuestosRetencion>();

        [XmlArray("Traslados"), XmlArrayItem("Traslado")]
        public List<ComprobanteImpuestosTraslado> Traslados { get; set; } = new List<ComprobanteImpuestosTraslado>();
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteImpuestosTraslado
    {
        [XmlAttribute] public decimal Base { get; set; }
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public string TipoFactor { get; set; }
        [XmlAttribute] public decimal TasaOCuota { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    [XmlType(Namespace = Serializer.V40.Namespace)]
    public class ComprobanteImpuestosRetencion
    {
        [XmlAttribute] public string Impuesto { get; set; }
        [XmlAttribute] public decimal Importe { get; set; }
    }

    public class ComprobanteEmisor
    {
        [XmlAttribute]
        public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string RegimenFiscal { get; set; }
        [XmlAttribute] public string FacAtrAdquirente { get; set; }
    }

    public class ComprobanteReceptor
    {
        [XmlAttribute]
        public string Rfc { get; set; }
        [XmlAttribute] public string Nombre { get; set; }
        [XmlAttribute] public string DomicilioFiscalReceptor { get; set; }
        [XmlAttribute] public string ResidenciaFiscal { get; set; }
        [XmlAttribute] public string NumRegIdTrib { get; set; }
        [XmlAttribute] public string RegimenFiscalReceptor { get; set; }
        [XmlAttribute] public string UsoCFDI { get; set; }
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
