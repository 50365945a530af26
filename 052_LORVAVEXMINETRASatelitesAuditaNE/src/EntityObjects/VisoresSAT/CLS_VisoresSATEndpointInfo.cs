/*
 * Describes a nested JSON response: a message and a data object holding a cut-off date, a label
 * and a factura. The factura's setEjercicio list nests setTipoComprobantes, then setvalores, then
 * setPeriodo lists. Each collection and nested object is a public field created empty, so a
 * missing key leaves an empty list or default object rather than null.
 */
using System;
using System.Collections.Generic;
using Newtonsoft.Json;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.VisoresSAT
{
    public class CLS_VisoresSATEndpointInfo
    {
        [JsonProperty("message")]
        public string Message { get; set; }

        /// <summary>
        /// Data Payload
        /// </summary>
        [JsonProperty("data")]
        public CLS_Data Data = new CLS_Data();
    }
    
    public class CLS_Data
    {
        [JsonProperty("fechaCorteWAT")]
        public DateTime? FechaCorteWAT { get; set; }
        [JsonProperty("labelDescription")]
        public string LabelDescription { get; set; }
        [JsonProperty("factura")]
        public CLS_Factura Factura = new CLS_Factura();
    }

    public class CLS_Factura
    {
        [JsonProperty("fechaCorte")]
        public DateTime? FechaCorte { get; set; }
        [JsonProperty("fechaGeneracion")]
        public DateTime? FechaGeneracion { get; set; }
        [JsonProperty("rfc")]
        public string RFC { get; set; }

        [JsonProperty("rfcEmisor")]
        public string RFCEmisor { get; set; }

        [JsonProperty("rfcReceptor")]
        public string RFCReceptor { get; set; }

        /// <summary>
        /// Tipo Comprobante
        /// </summary>
        [JsonProperty("tipo")]
        public string Tipo { get; set; }
        [JsonProperty("setEjercicio")]
        public List<CLS_SetEjercicio> SetEjercicio = new List<CLS_SetEjercicio>();
    }

    public class CLS_SetEjercicio
    {
        [JsonProperty("ejercicio")]
        public int Ejercicio { get; set; }
        /// <summary>
        /// This key is a plain string, separate from the setTipoComprobantes list below, and the
        /// two keys differ only by the final s.
        /// </summary>
        [JsonProperty("setTipoComprobante")]
        public string SetTipoComprobante { get; set; }
        [JsonProperty("setTipoComprobantes")]
        public List<CLS_SetTipoComprobantes> SetTipoComprobantes = new List<CLS_SetTipoComprobantes>();
    }

    public class CLS_SetTipoComprobantes
    {
        /// <summary>
        /// The key setPeriodo is a string at this level but a list of CLS_SetPeriodo inside
        /// CLS_SetValores, and the two bind independently.
        /// </summary>
        [JsonProperty("setPeriodo")]
        public string SetPeriodo { get; set; }
        [JsonProperty("tipoDeComprobante")]
        public string TipoDeComprobante { get; set; }
        /// <summary>
        /// The key is all lower case; when reading, Newtonsoft falls back to a case-insensitive
        /// match, and when writing it emits setvalores exactly.
        /// </summary>
        [JsonProperty("setvalores")]
        public List<CLS_SetValores> SetValores = new List<CLS_SetValores>();
    }

    public class CLS_SetValores
    {
        [JsonProperty("formaPago")]
        public string FormaPago { get; set; }
        [JsonProperty("metodoPago")]
        public string MetodoPago { get; set; }
        [JsonProperty("regimenFiscal")]
        public string RegimenFiscal { get; set; }
        [JsonProperty("usoCFDI")]
        public string UsoCFDI { get; set; }
        [JsonProperty("setPeriodo")]
        public List<CLS_SetPeriodo> SetPeriodo = new List<CLS_SetPeriodo>();
    }
}
