// Stand-in for the Scisa eFact SDK's Scisa.eFact.BusinessObjects.Comprobante, written from this project's callers.
using System;
using System.Collections.Generic;

namespace Scisa.eFact.BusinessObjects
{
    /// <summary>The CFD's content before it is signed.</summary>
    public class Comprobante
    {
        public DateTime fecha { get; set; }
        public string condicionesDePago { get; set; }
        public decimal descuento { get; set; }
        public string formaDePago { get; set; }
        public string metodoDePago { get; set; }
        public string motivoDescuento { get; set; }
        public decimal subTotal { get; set; }
        public decimal total { get; set; }
        public ComprobanteTipoDeComprobante tipoDeComprobante { get; set; }
        public ComprobanteEmisor Emisor { get; } = new ComprobanteEmisor();
        public ComprobanteReceptor Receptor { get; } = new ComprobanteReceptor();
        public List<ComprobanteConcepto> Conceptos { get; } = new List<ComprobanteConcepto>();
        public ComprobanteImpuestos Impuestos { get; } = new ComprobanteImpuestos();
    }
}
