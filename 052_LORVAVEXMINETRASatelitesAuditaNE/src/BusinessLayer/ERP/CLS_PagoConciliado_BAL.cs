using System.Collections;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.ERP;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP
{
    /// <summary>
    /// The ERP payments reconciled with the SAT's payment complements (book of CLS_PagoConciliado_DAL: the payment in the
    /// header, the invoices it pays in the detail, the columns its Insert writes), written from the installer (ChkAuditaNET),
    /// which creates its book and its reports.
    /// </summary>
    public class CLS_PagoConciliado_BAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_PagoConciliado_DAL.BookName, "Pagos conciliados del ERP contra el SAT",
                "NoDocumentoPago", "RFCEmpresa", "Clave", "RFC", "RazonSocial", "FechaPago:FECHA", "FormaPago", "Moneda",
                "TipoComprobante", "TipoCambio:NUMERO", "MontoPago:NUMERO", "SeriePago", "FolioPago", "UUIDPago", "RFCReceptorSAT", "RFCEmisorSAT",
                "NombreEmisorSAT", "UUIDPagoSAT", "FechaPagoSAT", "FechaFacturacionSAT", "FechaTimbradoSAT", "MonedaSAT", "MontoPagoSAT:NUMERO", "ExisteSAT:SINO",
                "DatosCorrectos:SINO", "ExisteEmpresa:SINO", "Notificar:SINO", "CorreoProveedor", "Plantillas", "Mensajes",
                "D:IdPagoERP:NUMERO", "D:SerieFactura", "D:FolioFactura", "D:UUIDFactura", "D:MonedaDR", "D:TipoCambioDR",
                "D:MetodoPago", "D:Parcialidad", "D:Departamento", "D:ReferenciaERP", "D:FechaRegistro:FECHA", "D:FechaFacturacion:FECHA",
                "D:ImporteFactura:NUMERO", "D:ImportePagado:NUMERO", "D:SaldoFactura:NUMERO", "D:Comentarios", "D:UUIDFacturaSAT", "D:MetodoPagoSAT",
                "D:MonedaDRSAT", "D:ImportePagadoSAT:NUMERO", "D:ImporteFacturaSAT:NUMERO", "D:DiferenciaFactura:NUMERO", "D:DiferenciaPago:NUMERO", "D:ExisteSAT:SINO",
                "D:DatosCorrectos:SINO", "D:ExisteEmpresa:SINO", "D:Mensajes", "D:Errores");
        }

        private readonly CLS_PagoConciliado_DAL DAL = new CLS_PagoConciliado_DAL();

        /// <summary>The reconciliation procedure of the payments against the SAT's complements.</summary>
        public void VerifyStoredProcedureConciliacionPagosSAT()
        {
            DAL.VerifyStoredProcedureConciliacionPagosSAT();
        }

        /// <summary>The procedure of the report of the payments in instalments.</summary>
        public void VerifyStoredProcedureConciliacionPagosParcialidadSAT()
        {
            DAL.VerifyStoredProcedureConciliacionPagosParcialidadSAT();
        }

        /// <summary>The procedures of the manual reconciliation (pending payments, suggestions, reconciling).</summary>
        public void verifyDefaultStoredProcedures()
        {
            DAL.VerifyStoredProcedureConciliacionManual();
        }

        /// <summary>The progress callback of the reconciliation (the data class reports through it).</summary>
        public CLS_BackgroundCallBack CallBack
        {
            get { return DAL.CallBack; }
            set { DAL.CallBack = value; }
        }

        /// <summary>
        /// Reconciles the ERP payments of origin Tipo (payment dates inicio..final, all when empty; RFC, all when empty;
        /// ISRFCorNDP "NDP" when RFC names a payment document) with the SAT's complements and saves the results in the
        /// book. Answers the payments the SAT holds no complement for when SavePaymentsNotIssued, else the book's payments.
        /// </summary>
        public DataTable ConciliarPagos(string inicio, string final, string Tipo, string RFC, string ISRFCorNDP, bool SavePaymentsNotIssued)
        {
            DAL.ConciliarPagos(inicio, final, Tipo, RFC, ISRFCorNDP);
            return SavePaymentsNotIssued ? GetReportPagosERPNoEmitidos(inicio, final, Tipo) : DAL.GetConciliacionPagos(inicio, final, Tipo).Tables["Pagos"];
        }

        /// <summary>The reconciled payments ("Pagos") and their invoices ("Facturas"); with SoloSAT "SI" only the payments the SAT holds.</summary>
        public DataSet GetConciliacionPagos(string inicio, string final, string Tipo, string RFC, string ISRFCorNDP, string SoloSAT)
        {
            DataSet ds = DAL.GetConciliacionPagos(inicio, final, Tipo);
            if (SoloSAT == "SI")
            {
                foreach (DataRow row in ds.Tables["Pagos"].Select("ExisteSAT = 0"))
                {
                    foreach (DataRow factura in row.GetChildRows("Facturas")) factura.Delete();
                    row.Delete();
                }
                ds.AcceptChanges();
            }
            return ds;
        }

        /// <summary>The ERP payments of origin Tipo paid between inicio and final (all when empty) that the SAT holds no complement for.</summary>
        public DataTable GetReportPagosERPNoEmitidos(string inicio, string final, string Tipo)
        {
            return new CLS_PagosERP_BAL().CargarReportePagosNoTimbrados(inicio, final, Tipo);
        }

        /// <summary>The SAT's invoices in instalments (PPD) of origin Tipo that no payment complement settles yet.</summary>
        public DataTable GetReportFacturasERPNoEmitidos(string Tipo)
        {
            Hashtable parameters = new Hashtable { { "@FHAINI", "" }, { "@FHAFIN", "" }, { "@ORIGEN", Tipo } };
            return SqlHelper.GetTableFromStoredProcedure("usp_RPT_FACTURAS_NOEMITIDOS_COMPLEMENTARIOS", parameters, CONFIG.SystemConnectionString, 3600);
        }

        private static readonly List<CLS_ReportQuestionInfo> RFCQuestion = new List<CLS_ReportQuestionInfo>();

        private static int Report(string Name, string Description, string Where)
        {
            return CLS_SATBookBuilder.GetOrCreateReport(Name, Description,
                "SELECT * FROM " + CLS_PagoConciliado_DAL.BookName + " WHERE NUM_DOC > 0" + Where + " ORDER BY FechaPago", RFCQuestion);
        }

        /// <summary>The payments whose data agree with the SAT's.</summary>
        public int GetOrCreateReportPagosERPConciliados()
        {
            return Report("PagosERPConciliados", "Pagos del ERP conciliados con el SAT", " AND ExisteSAT = 1 AND DatosCorrectos = 1");
        }

        /// <summary>The payments of the ERP whose complement the SAT does not hold.</summary>
        public int GetOrCreateReportPagosERPNoEmitidos()
        {
            return Report("PagosERPNoEmitidos", "Pagos del ERP sin complemento de pago en el SAT", " AND ExisteSAT = 0");
        }

        /// <summary>The payments with the status of their supplier's RFC (the messages of the reconciliation).</summary>
        public int GetOrCreateReportPagosERPEstatusRFC()
        {
            return Report("PagosERPEstatusRFC", "Pagos del ERP y el estatus del RFC", "");
        }

        /// <summary>The payments in the SAT whose data differ from the ERP's.</summary>
        public int GetOrCreateReportFacturasERPNoEmitidosComplementarios()
        {
            return Report("FacturasERPNoEmitidosComplementarios", "Pagos con diferencias entre el ERP y el SAT", " AND ExisteSAT = 1 AND DatosCorrectos = 0");
        }
    }
}
