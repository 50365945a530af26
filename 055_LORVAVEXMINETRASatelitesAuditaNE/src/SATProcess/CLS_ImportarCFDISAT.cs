/*
 * Declares five nested data-holder classes inside the partial class CLS_ImportarCFDISAT. Apart
 * from one constructor, they have only auto-properties and no behavior. Other code fills these
 * objects and passes them along, and nothing here checks, converts or links their values. Each
 * field therefore keeps whatever format the caller assigns, and the classes do not reference one
 * another.
 */
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using System;
using System.Drawing;
using System.IO.Compression;
using System.Windows.Forms;
using Ionic.Zip;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess
{
    partial class CLS_ImportarCFDISAT
    {
        /// <summary>
        /// Tax amounts are strings here, but Total_Pagado is decimal and Fecha_Pago is DateTime, so
        /// only those two can be used in arithmetic or date comparison without parsing. A fresh
        /// instance has Total_Pagado 0 and Fecha_Pago DateTime.MinValue, and every string starts
        /// null.
        /// </summary>
        public class gComprobanteSATENC_GVC_ENC_BCR
        {
            public string V_Tipo { get; set; }
            public string Autorizado { get; set; }
            public string ISR { get; set; }
            public string IVA { get; set; }
            public string IEPS { get; set; }
            public string RET_IVA { get; set; }
            public string RET_ISR { get; set; }
            public decimal Total_Pagado { get; set; }
            public DateTime Fecha_Pago { get; set; }
            public string Serie_Pago { get; set; }
            public string Folio_Pago { get; set; }
        }
        /// <summary>
        /// Every money, exchange-rate and date value in this class is a string, so callers must
        /// parse fields such as V_Subtotal, V_Descuento and V_Total before any calculation. For
        /// example, V_Total = "116.00" has to be converted before it can be compared with a decimal
        /// such as Total_Pagado. The only constructor takes an argument, so every instance must
        /// state F_Existe when it is created.
        /// </summary>
        public class gComprobanteSATENC
        {
            public bool Col_AutosEMI { get; set; }
            public bool Col_EstatusEMI { get; set; }
            public bool Col_Canceladas { get; set; }
            public string Factura_Cancelada { get; set; }
            public string Info_Complementos { get; set; }
            public string Archivo { get; set; }
            public string Emp_Rfc { get; set; }
            public string Org_Rfc { get; set; }
            public string Documento_Xml { get; set; }
            public string V_Tipo { get; set; }
            public string V_Estatus { get; set; }
            public string Emi_Rfc { get; set; }
            public string Emi_Nombre { get; set; }
            public string Emi_RegimenFiscal { get; set; }
            public string Rec_Rfc { get; set; }
            public string Rec_Nombre { get; set; }
            public string Rec_RegimenFiscal { get; set; } // Clave de regimen fsical del recpector
            public string Documento { get; set; }
            public string V_Serie { get; set; }
            public string V_Folio { get; set; }
            public string V_Fecha { get; set; }
            public string F_Fecha_Emision { get; set; }
            public string F_Fecha_Aprovacion { get; set; }
            public string Folio_Aprobacion { get; set; }
            public string Cer_Anterior { get; set; }
            public string V_FormaPago { get; set; }
            public string V_MetodoPago { get; set; }
            public string V_Moneda { get; set; }
            public string V_Cambio { get; set; }
            public string V_Subtotal { get; set; }
            public string V_Descuento { get; set; }
            public string V_Total_Impuestos_Retenidos { get; set; }
            public string V_Total_Impuestos_Trasladados { get; set; }
            public string V_Impuestos { get; set; }
            public string V_Total { get; set; }
            public string V_Comprobante { get; set; }
            public string V_Certificado { get; set; }
            public string C_CertificadoSAT { get; set; }
            public string V_FechaEncoder { get; set; }
            public string V_FormaPagoCatalogo { get; set; }
            public string Tipo_Operacion { get; set; }
            public bool F_Existe { get; set; }
            /// <summary>
            /// Only F_Existe is assigned. The three Col_ flags start false and all string
            /// properties start null until the caller sets them.
            /// </summary>
            public gComprobanteSATENC(bool F_Existe)
            {
                this.F_Existe = F_Existe;
            }
        }
        /// <summary>
        /// Pairs a type label with an integer count. Conteo starts at 0 and nothing here increments
        /// it or prevents negative values.
        /// </summary>
        public class gMaestraSat
        {
            public string TipoArchivo { get; set; }
            public int Conteo { get; set; }
        }
        /// <summary>
        /// Mixes decimal amounts with string currency and exchange-rate fields. F_FEcha_Pago and
        /// F_FechaEncoder are int rather than DateTime, so whoever fills them must encode date
        /// values as integers. The saldo and payment fields are independent, and nothing here keeps
        /// V_ImpSaldoAnt, V_ImpPagado and V_ImpSaldoInsoluto consistent with one another.
        /// </summary>
        public class gComprobanteSATENC_GVC_COMP
        {
            public string V_Folio_DR { get; set; }
            public string V_Serie_DR { get; set; }
            public string V_Moneda_DR { get; set; }
            public decimal P_Equivalencia { get; set; }
            public decimal V_NumParcialidad { get; set; }
            public string V_MetodoDePagoDR { get; set; }
            public decimal V_ImpSaldoInsoluto { get; set; }
            public decimal V_ImpSaldoAnt { get; set; }
            public decimal V_ImpPagado { get; set; }
            public string Estatus_PPD { get; set; }
            public decimal V_AmortizoSaldo { get; set; }
            public decimal V_TotalPagado { get; set; }
            public string V_UUID { get; set; }
            public string V_UUIDPago { get; set; }
            public int F_FEcha_Pago { get; set; }
            public int F_FechaEncoder { get; set; }
            public string V_Serie { get; set; }
            public string V_Folio { get; set; }
            public string V_FormaDePagoP { get; set; }
            public string V_MonedaP { get; set; }
            public string V_TipoCambioP { get; set; }
            public decimal V_Monto { get; set; }
            public string V_estatus { get; set; }
            public string Tipo_de_Comprobante_P { get; set; }
            public string V_TipoCambioDR { get; set; }
            public decimal V_ImporteTraslado { get; set; }
            public string V_FechaDeCancelacion { get; set; }
            public decimal V_ImpSaldoInsolutoTot { get; set; }
            public string Curso_IdCurso { get; set; }
            public string Curso_Nombre { get; set; }
            public string Curso_Sede { get; set; }
            public string Curso_Clasificacion { get; set; }
            public string Curso_IdClasificacion { get; set; }
            public DateTime Curso_Hora_Inicial { get; set; }
            public DateTime Curso_Hora_Final { get; set; }
            /// <summary>
            /// This is a double, unlike the decimal amounts, so it is subject to binary
            /// floating-point rounding. It is not derived from Curso_Hora_Inicial and
            /// Curso_Hora_Final here and can disagree with them.
            /// </summary>
            public double Curso_HorasImpartidas { get; set; }
        }
        /// <summary>
        /// Carries a table name, a message text and an Icon value. Icon is a plain int with no enum
        /// or range check, so any integer is accepted.
        /// </summary>
        public class CLS_OpcionColumnas
        {
            public string TableName { get; set; }
            public string Msj { get; set; }
            public int Icon { get; set; }
        }
    }
}
