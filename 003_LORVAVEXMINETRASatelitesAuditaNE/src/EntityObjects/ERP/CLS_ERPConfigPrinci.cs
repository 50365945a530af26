/*
 * Defines three data classes for an ERP link. The first is a template setting with minimum and
 * maximum days. The second is the ERP configuration, with folder paths, tolerances, dates and a
 * list of those templates. The third is a payment record with payment, supplier and invoice
 * fields. None of the three holds logic. Each has a nested FieldNames class of string keys, and
 * each also has properties without a key.
 */
using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    public class CLS_ConfigPlantillaInfo
    {
        public class FieldNames
        {
            public const string IdPlantilla = "IdPlantilla";
            /// <summary>
            /// These keys differ from their property names: DiasMinimo maps to "DMinimo" and
            /// DiasMaximo to "DMaximo". Nothing here keeps DiasMinimo at or below DiasMaximo.
            /// </summary>
            public const string DiasMinimo = "DMinimo";
            public const string DiasMaximo = "DMaximo";
        }
        public int IdPlantilla { get; set; }
        public int DiasMinimo { get; set; }
        public int DiasMaximo { get; set; }
    }
    public class CLS_ConfigERPInfo
    {
        /// <summary>
        /// Only four of the nine properties have a key. DiferenciaCantidades, FechaEntradaVigor,
        /// ToleranciaEntregaPendiente, FechaInicioValidacion and Plantillas have none.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string TxtPath = "TxtPath";
            public const string ErroresPath = "ErroresPath";
            public const string ExitososPath = "ExitososPath";

        }
        public int Id { get; set; }
        public string TxtPath { get; set; }
        public string ErroresPath { get; set; }
        public string ExitososPath { get; set; }
        /// <summary>
        /// These values are decimal, unlike the double amounts in CLS_PagosERPInfo, so a value such
        /// as 0.1 is held exactly.
        /// </summary>
        public decimal DiferenciaCantidades { get; set; }
        public DateTime FechaEntradaVigor { get; set; }
        public decimal ToleranciaEntregaPendiente { get; set; }
        public DateTime FechaInicioValidacion { get; set; }

        /// <summary>
        /// There is no initializer, so Plantillas is null on a new instance; reading Count before a
        /// list is assigned throws NullReferenceException.
        /// </summary>
        public List<CLS_ConfigPlantillaInfo> Plantillas { get; set; }
    }
    public class CLS_PagosERPInfo
    {
        /// <summary>
        /// Thirty keys, each named as its property except Id, which maps to "NUM_DOC". MyProperty,
        /// HasError, MetodoPago, Comentarios and ObjetoImpDR have no key.
        /// </summary>
        public class FieldNames
        {
            public const string Id = "NUM_DOC";
            public const string Version = "Version";
            public const string RFCEmisor = "RFCEmisor";
            public const string OrigenComprobante = "OrigenComprobante";
            public const string TipoComprobante = "TipoComprobante";
            public const string NoDocumentoPago = "NoDocumentoPago";
            public const string SeriePago = "SeriePago";
            public const string FolioPago = "FolioPago";
            public const string UUIDPago = "UUIDPago";
            public const string ClaveProveedor = "ClaveProveedor";
            public const string RFCProveedor = "RFCProveedor";
            public const string RazonSocialProveedor = "RazonSocialProveedor";
            public const string FechaPago = "FechaPago";
            public const string FormaPago = "FormaPago";
            public const string Moneda = "Moneda";
            public const string TipoCambio = "TipoCambio";
            public const string MontoPago = "MontoPago";
            public const string FechaRegistro = "FechaRegistro";
            public const string SerieFactura = "SerieFactura";
            public const string FolioFactura = "FolioFactura";
            public const string UUIDFactura = "UUIDFactura";
            public const string FechaFacturacion = "FechaFacturacion";
            public const string MonedaDR = "MonedaDR";
            public const string TipoCambioDR = "TipoCambioDR";
            public const string Parcialidad = "Parcialidad";
            public const string ImporteFactura = "ImporteFactura";
            public const string ImportePagado = "ImportePagado";
            public const string SaldoFactura = "SaldoFactura";
            public const string Departamento = "Departamento";
            public const string ReferenciaERP = "ReferenciaERP";

        }
        public int MyProperty { get; set; }
        public int Id { get; set; }
        public string Version { get; set; }
        public string RFCEmisor { get; set; }
        public string OrigenComprobante { get; set; }
        public string TipoComprobante { get; set; }
        public string NoDocumentoPago { get; set; }
        public string SeriePago { get; set; }
        public string FolioPago { get; set; }
        public string UUIDPago { get; set; }
        public string ClaveProveedor { get; set; }
        public string RFCProveedor { get; set; }
        public string RazonSocialProveedor { get; set; }
        /// <summary>
        /// Unset dates hold DateTime.MinValue, since DateTime is not nullable here.
        /// </summary>
        public DateTime FechaPago { get; set; }
        public string FormaPago { get; set; }
        public string Moneda { get; set; }
        public double TipoCambio { get; set; }
        public double MontoPago { get; set; }
        public DateTime FechaRegistro { get; set; }
        public string SerieFactura { get; set; }
        public string FolioFactura { get; set; }
        public string UUIDFactura { get; set; }
        public DateTime FechaFacturacion { get; set; }
        public string MonedaDR { get; set; }
        public double TipoCambioDR { get; set; }
        public string Parcialidad { get; set; }
        /// <summary>
        /// Invoice amount, paid amount and balance are independent settable values and nothing here
        /// computes SaldoFactura. For example, 1000 billed and 400 paid shows a balance of 600 only
        /// if the caller stores it.
        /// </summary>
        public double ImporteFactura { get; set; }
        public double ImportePagado { get; set; }
        public double SaldoFactura { get; set; }
        public string Departamento { get; set; }
        public string ReferenciaERP { get; set; }
        /// <summary>
        /// This is false on a new instance, so a record reads as error-free until something sets
        /// it.
        /// </summary>
        public bool HasError { get; set; }
        public string MetodoPago { get; set; }
        public string Comentarios { get; set; }
        public string ObjetoImpDR { get; set; }
    }
}
