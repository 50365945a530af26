using System;
using System.Collections.Generic;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    /// <summary>
    /// A payment of the ERP reconciled with the SAT's payment complement (the payments' reconciliation book, written from
    /// CLS_PagoConciliado_DAL): the payment as the ERP holds it, as the SAT holds it, and the invoices it pays.
    /// </summary>
    public class CLS_PagoConciliado_Info
    {
        /// <summary>The columns of the book's header and detail, named as the data class writes and filters them.</summary>
        public enum Field
        {
            NUM_DOC, NoDocumentoPago, RFCEmpresa, RFC, ExisteEmpresa, ExisteSAT, DatosCorrectos, Mensajes, Moneda, UUIDPagoSAT,
            IdPagoERP, SerieFactura, FolioFactura, UUIDFactura, UUIDFacturaSAT, MonedaDR, MonedaDRSAT, TipoCambioDR, TipoCambioDRSAT,
            MetodoPago, MetodoPagoSAT, Parcialidad, Departamento, ReferenciaERP, FechaRegistro, FechaFacturacion, ImporteFactura,
            ImporteFacturaSAT, ImportePagado, ImportePagadoSAT, SaldoFactura, DiferenciaFactura, DiferenciaPago, Comentarios, Errores,
            ErroresPago, TipoError, Obligatorio, CambioEstatus, EstatusFacturaSAT, EstatusFacturaERPEnSAT, EstatusPagoSAT,
            EstatusPagoERPEnSAT, FacturaConciliadoManual, PagoConciliadoManual, SustitucionFactura, SustitucionPago,
            DocumentopagoUUIDMAESTRA
        }

        /// <summary>An invoice the payment pays, as the ERP and the SAT hold it.</summary>
        public class CLS_FacturaConcliada_Info
        {
            public int IdPagoERP { get; set; }
            public string SerieFactura { get; set; }
            public string FolioFactura { get; set; }
            public string UUIDFactura { get; set; }
            public string MonedaDR { get; set; }
            public decimal TipoCambioDR { get; set; }
            public string MetodoPago { get; set; }
            public string Parcialidad { get; set; }
            public string Departamento { get; set; }
            public string ReferenciaERP { get; set; }
            public DateTime FechaRegistro { get; set; }
            public DateTime FechaFacturacion { get; set; }
            public decimal ImporteFactura { get; set; }
            public decimal ImportePagado { get; set; }
            public decimal SaldoFactura { get; set; }
            public string Comentarios { get; set; }
            public string UUIDFacturaSAT { get; set; }
            public string MetodoPagoSAT { get; set; }
            public string MonedaDRSAT { get; set; }
            public decimal ImportePagadoSAT { get; set; }
            public decimal ImporteFacturaSAT { get; set; }
            public decimal DiferenciaFactura { get; set; }
            public decimal DiferenciaPago { get; set; }
            public bool ExisteSAT { get; set; }
            public bool DatosCorrectos { get; set; }
            public bool ExisteEmpresa { get; set; }
            public string Mensajes { get; set; }
            public string Errores { get; set; }
        }

        /// <summary>The document number of the payment in the book.</summary>
        public int Id { get; set; }
        public string NoDocumentopago { get; set; }
        public string RFCEmpresa { get; set; }
        public string Clave { get; set; }
        public string RFC { get; set; }
        public string RazonSocial { get; set; }
        public DateTime FechaPago { get; set; }
        public string FormaPago { get; set; }
        public string Moneda { get; set; }
        public string TipoComprobante { get; set; }
        public decimal TipoCambio { get; set; }
        public decimal MontoPago { get; set; }
        public string SeriePago { get; set; }
        public string FolioPago { get; set; }
        public string UUIDPago { get; set; }
        public string RFCReceptorSAT { get; set; }
        public string RFCEmisorSAT { get; set; }
        public string NombreEmisorSAT { get; set; }
        public string UUIDPagoSAT { get; set; }
        public DateTime? FechaPagoSAT { get; set; }
        public DateTime? FechaFacturacionSAT { get; set; }
        public DateTime? FechaTimbradoSAT { get; set; }
        public string MonedaSAT { get; set; }
        public decimal MontoPagoSAT { get; set; }
        public bool ExisteSAT { get; set; }
        public bool DatosCorrectos { get; set; }
        public bool ExisteEmpresa { get; set; }
        /// <summary>Whether the supplier is sent the notification of the payment's differences.</summary>
        public bool Notificar { get; set; }
        public string CorreoProveedor { get; set; }
        public string Plantillas { get; set; }
        public string Mensajes { get; set; }
        public List<CLS_FacturaConcliada_Info> Facturas { get; set; } = new List<CLS_FacturaConcliada_Info>();
    }
}
