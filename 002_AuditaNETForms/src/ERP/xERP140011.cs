/*
 * Shows payment records in DevExpress grids inside a ribbon form, emails suppliers a summary of a
 * payment, and exports a grid to Excel or PDF. EnviarCorreo picks one of six email templates from
 * the row's template flags and fills the template's placeholders. For the detail table it calls
 * crearTablaDetalle, which reads every row in ALLgridControl's table that shares the payment
 * document number. It then sends the message through the SMTP settings from the client
 * configuration. Every outcome, including failures, is written back into the same row through
 * InsertarCorreosErroresyExistosos. ExportToExceltoPdf prepares a grid view's print options,
 * exports by file extension, then tries to open the result.
 */
#region Using
using System;
using System.Data;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Text;
using System.Drawing;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;

#endregion

namespace AuditaNET.Forms.ERP
{
    public partial class xERP140011 : eBookGeneralRibbonForm
    {
        DevExpress.Utils.OptionsLayoutGrid options;

        public DataSet dsGeneral { get; set; }

        public string Origen { get; set; }

        private string fileNameConfig = string.Empty;

        public string FInicio { get; set; }

        public string FFin { get; set; }

        private LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundCallBack CallBack;

        private CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// These four counters start at zero, because integer instance fields default to zero.
        /// </summary>
        int sumExisteSAT;
        int sumExisteEmpresa;
        int sumDatosCorrectos;
        int sumEstatus;

        /// <summary>
        /// Container for the designer-created components, following the usual Windows Forms
        /// designer pattern.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ExportarbarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem XMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerFormatoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DescargarXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DescargarPDFBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ResumenbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExcelDetalladobarButtonItem;
        /// <summary>
        /// crearTablaDetalle casts this grid's DataSource to DataTable, so the grid must be bound
        /// to a DataTable before any email is sent.
        /// </summary>
        public DevExpress.XtraGrid.GridControl ALLgridControl;
        public DevExpress.XtraGrid.Views.Grid.GridView ALLgridView;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla2RepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn ANogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ANoDocumentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ARFCEmpresagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AClaveProveedorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ARFCProveedorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ARazonSocialProvgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FormaPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ATipoCambiogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AMontoPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ASeriePagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFolioPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AUUIDPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AValidarExistenciagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AValidarDatosCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AExistenciaEmpresagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla1RepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla3RepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla4RepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plnatilla5RepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla6RepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn AErroresgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AMensajesgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AUUIDComplementogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFechaPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ARFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ANombreEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ARFCReceptorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AMonedagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ASerieFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFolioFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AUUIDFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AMonedaDRgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AParcialidadgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ADepartamentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AReferenciaERPgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFechaRegistrogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AImporteFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AImportePagadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ASaldoFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AUUIDFacturaSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFechaFacturacionSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AFechaTimbradoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AMonedaDRSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AImportePagadoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AImporteFacturaSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ADif_FacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ADif_PagogridColumn;
        private DevExpress.XtraBars.BarButtonItem CompararAuditbarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn AMetodoPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ComentariosERPGridColumn;
        private DevExpress.XtraBars.BarButtonItem VerPagosBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarButtonItem SelectButtonItem;
        private DevExpress.XtraBars.BarButtonItem UnselectButtonItem;
        private DevExpress.XtraBars.BarButtonItem NotificarbarButtonItem;
        public DevExpress.XtraGrid.GridControl ReportegridControl;
        public DevExpress.XtraGrid.Views.Grid.GridView FacturasgridView;
        private DevExpress.XtraGrid.Columns.GridColumn SerieFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaDRgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioDRgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ParcialidadgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DepartamentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ReferenciaERPgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaRegistrogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ComentariosDetGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDFacturaSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaDRSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteFacturaSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn Dif_FacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn Dif_PagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ErroresDETgridColumn;
        public DevExpress.XtraGrid.Views.Grid.GridView ReportegridView;
        private DevExpress.XtraGrid.Columns.GridColumn CorreoEnviado;
        private DevExpress.XtraGrid.Columns.GridColumn NumeroColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NoDocumentoPagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ClaveProveedorColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCProveedorColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialProveedorColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FormaPagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriePagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioPagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDPagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoPagoERPGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ValidarExistencia;
        private DevExpress.XtraGrid.Columns.GridColumn ValidarDatos;
        private DevExpress.XtraGrid.Columns.GridColumn ExistEmpresaColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NotificarColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit8;
        private DevExpress.XtraGrid.Columns.GridColumn CorreoProveedorGridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla1;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla2;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla3;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla4;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla5;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla6;
        private DevExpress.XtraGrid.Columns.GridColumn ErroresColumn;
        private DevExpress.XtraGrid.Columns.GridColumn msgColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDPagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoSATGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NombreEmisorSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturacionSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoSATgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit NotificarRepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoPagoSATgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit ExisteSATrepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioDRSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioSATPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ObligatoriogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ObligatorioPagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ATipoCambioDRSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ATipoCambioPagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AMontoPagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ATipoCAmbioDRgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusPagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PagoSustituidogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit PagoSustituidorepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit EstatusPagoSATrepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit ExistePagoSATrepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit ObligatorioRepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn CambioEstatusgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit CambioEstatusPagoRepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn AEstatusPagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoSATFacturagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturacionSATFacturagridColumn;
        private DevExpress.XtraBars.BarButtonItem FilterbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem btnConciliacionManual;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit EstatusFacturaERPrepositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn AEstatusFacturaGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoErrorgridColumn;
        private DevExpress.XtraBars.BarButtonItem ForceBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DeleteForceBarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn FacturaConciliadoManualgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PagoConciliadoManualgridColumn;
        private DevExpress.XtraBars.BarButtonItem RecordBarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn TipoErrroPagoGridColumn;

        /// <summary>
        /// InitializeComponent builds every designer control declared above, so it must run before
        /// any of those fields are used.
        /// </summary>
        public xERP140011()
        {
            InitializeComponent();
            
        }

        /// <summary>
        /// Sends one supplier email for a payment row and records the result in that row's
        /// CorreoEnviado and TipoError columns instead of returning it. The row must have the
        /// columns No, Plantilla1 to Plantilla6, CorreoProveedor, MontoPago, FechaPago and
        /// NoDocumentoPago. A missing column or an unconvertible value throws. That exception is
        /// caught, the row is marked as failed, and a new exception is thrown to the caller.
        /// </summary>
        private void EnviarCorreo(DataRow row)
        {
            try
            {
                // Convert.ToInt32 throws on DBNull or non-numeric text, so a row without a valid
                // No goes straight to the catch block and is marked as a failed send.
                int No = Convert.ToInt32(row["No"]);
                CLS_EmailTemplateInfo Email = new CLS_EmailTemplateInfo();
                CLS_EmailTemplate EmailBAL = new CLS_EmailTemplate();

                CLS_ClientConfiguration ClientConfigurationBAL = new CLS_ClientConfiguration();
                // Configuration and company data are loaded before a template is chosen, so a
                // failure here is also recorded as "Error al enviar correo".
                CLS_EstuderConfigurationInfo EstuderConfigInfo = ClientConfigurationBAL.GetConfig();
                // This separate instance is replaced later by a reference to EstuderConfigInfo, so
                // the SMTP values used for sending are the ones returned by GetConfig.
                CLS_EstuderConfigurationInfo EstuderConfigInfotmp = new CLS_EstuderConfigurationInfo();

                CLS_CompaniaBAL Compania = new CLS_CompaniaBAL();
                CLS_CompaniaInfo CompaniaInfo = Compania.GetCompaniaInfo();

                // Only the first flag holding exactly "SI" counts, checked in order 1 to 6, and
                // the comparison is case-sensitive. For example, if Plantilla2 and Plantilla5 are
                // both "SI", template "Plantilla ERP 2" is used. A value such as "si" or "Sí" does
                // not match.
                if (row["Plantilla1"].ToString() == "SI")
                {
                    Email = EmailBAL.GetEmailTemplate("Plantilla ERP 1");
                }
                else if (row["Plantilla2"].ToString() == "SI")
                {
                    Email = EmailBAL.GetEmailTemplate("Plantilla ERP 2");
                }
                else if (row["Plantilla3"].ToString() == "SI")
                {
                    Email = EmailBAL.GetEmailTemplate("Plantilla ERP 3");
                }
                else if (row["Plantilla4"].ToString() == "SI")
                {
                    Email = EmailBAL.GetEmailTemplate("Plantilla ERP 4");
                }
                else if (row["Plantilla5"].ToString() == "SI")
                {
                    Email = EmailBAL.GetEmailTemplate("Plantilla ERP 5");
                }
                else if (row["Plantilla6"].ToString() == "SI")
                {
                    Email = EmailBAL.GetEmailTemplate("Plantilla ERP 6");
                }
                else
                {
                    // The row is marked before returning, so a row with no template is recorded as
                    // not sent rather than left unchanged.
                    InsertarCorreosErroresyExistosos(row, false, "No se selecciono plantilla");
                    return;
                }

                string BodyT = Email.Body;
                List<string> Correos = new List<string>();
                string Letra = string.Empty;

                // A DataRow indexer returns DBNull rather than null for an empty cell.
                // DBNull.ToString() is an empty string, so IsNullOrWhiteSpace is the check that
                // catches it. In that case nothing is sent and the method ends after recording the
                // message.
                if (row["CorreoProveedor"] == null || string.IsNullOrWhiteSpace(row["CorreoProveedor"].ToString()))
                {
                    InsertarCorreosErroresyExistosos(row, false, "Correo no Definido");
                }
                else
                {

                    foreach (var item in row["CorreoProveedor"].ToString().Split(';'))
                    {
                        Correos.Add(item.Trim());
                    }

                    // The amount in words comes from Functions.NumeroALetra and is only
                    // substituted for @letra below.
                    Letra = Functions.NumeroALetra(Convert.ToDouble(row["MontoPago"]));
                    // Replace is case-sensitive and replaces every occurrence. Because @tabla is
                    // inserted before @monto, @FechaPago and @letra are replaced, those later
                    // replacements also act on any matching text inside the inserted table.
                    BodyT = BodyT.Replace("@Empresa",CompaniaInfo.RazonSocial);
                    BodyT = BodyT.Replace("@tabla", crearTablaDetalle(row));

                    // N2 uses the current culture. Under comma grouping with a dot decimal, a
                    // MontoPago of 1234.5 becomes "1,234.50 ", with the trailing space coming from
                    // the format string.
                    BodyT = BodyT.Replace("@monto", string.Format("{0} ",Convert.ToDouble(row["MontoPago"].ToString()).ToString("N2")));
                    // The date is parsed from its string form with the current culture and then
                    // rewritten as day/month/year. For example, a value parsed as 5 March 2024
                    // becomes "05/03/2024".
                    BodyT = BodyT.Replace("@FechaPago", Convert.ToDateTime(row["FechaPago"].ToString()).ToString("dd/MM/yyyy"));
                    BodyT = BodyT.Replace("@letra", Letra);
                    Email.Body = BodyT;

                    EstuderConfigInfotmp = EstuderConfigInfo;


                    // SmtpLogin is passed in both the third and fifth positions, and Email.Subject
                    // in two positions. Any exception from sending falls into the catch block
                    // below.
                    CLS_Email.SendEmailMessage(EstuderConfigInfotmp.SmtpServer, EstuderConfigInfotmp.SmtpPort,
                        EstuderConfigInfotmp.SmtpLogin, EstuderConfigInfotmp.SmtpPass,
                        EstuderConfigInfotmp.SmtpLogin, Email.Subject, Correos, Email.Subject, Email.Body, false, true, null, EstuderConfigInfotmp.SmtpSSL);
                   
                    // Success is recorded only after SendEmailMessage returns without throwing.
                    InsertarCorreosErroresyExistosos(row, true, "Correo Enviado");
                }
            }
            catch (Exception ex)
            {

                // The row is marked as failed before rethrowing. The new exception keeps only the
                // original message, prefixed with "EnviarCorreo:", and has no inner exception, so
                // the original stack trace is not carried.
                InsertarCorreosErroresyExistosos(row, false, "Error al enviar correo");
                throw new Exception(string.Format("EnviarCorreo: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds the HTML detail table placed in the email body. The passed row only supplies the
        /// NoDocumentoPago key. The table lists every row of ALLgridControl's DataTable with that
        /// key, so one payment that covers several invoices produces several lines. If the
        /// DataSource is not a DataTable, the "as" cast yields null, Select throws, and the error
        /// is rethrown prefixed with "CrearTablaDetalle:".
        /// </summary>
        private string crearTablaDetalle(DataRow complemento)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                int i = 1;
                // Single quotes are doubled for the DataTable filter syntax. For example, a
                // document number O'Neil becomes the filter NoDocumentoPago='O''Neil'.
                DataRow[] rowT = ((ALLgridControl.DataSource) as DataTable).Select(string.Format("NoDocumentoPago='{0}'", complemento["NoDocumentoPago"].ToString().Replace("'", "''")));

                // The counter is set to 1 just above and never changed, so the header row is
                // always written.
                if (i == 1)
                {


                    sb.AppendFormat(@"<CENTER><TABLE BORDER='0' WIDTH=1568><tr bgcolor='#6699FF'>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=148>Empresa</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=115>Fecha Factura</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=67>Moneda</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=132>Importe Factura</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=162>Documento Pago</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=162>Serie Pago</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=162>Folio Pago</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=120>Fecha de Pago</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=109>Importe Pagado</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=457>UUIDPAGO</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD WIDTH=457>UUIDFactura</TD>{0}", Environment.NewLine);
                    sb.AppendFormat(@"</tr>{0}", Environment.NewLine);
                }

                // When no rows match, the result is a header-only table that is still closed
                // properly below.
                foreach (DataRow row in rowT)
                {
                    // Both dates are parsed from their string form with the current culture. An
                    // unparsable value throws and aborts the whole table.
                    DateTime FechaFactura = Convert.ToDateTime(row["FechaFacturacion"].ToString());
                    DateTime FechaPago = Convert.ToDateTime(row["FechaPago"].ToString());

                    sb.AppendFormat(@"<TR>{0}", Environment.NewLine);
                    sb.AppendFormat(@"<TD>{0}</TD>", row["RazonSocial"].ToString());
                    sb.AppendFormat(@"<TD>{0}</TD>", FechaFactura.ToString("dd/MM/yyyy"));
                    sb.AppendFormat(@"<TD>{0}</TD>", row["Moneda"].ToString());
                    // C2 formats with the current culture's currency symbol, not the row's Moneda.
                    // For example, 1500 renders as "$1,500.00" under en-US even for a row in
                    // another currency.
                    sb.AppendFormat(@"<TD>{0}</TD>", Convert.ToDouble(row["ImporteFactura"].ToString()).ToString("C2"));
                    sb.AppendFormat(@"<TD>{0}</TD>", row["NoDocumentoPago"].ToString());
                    sb.AppendFormat(@"<TD>{0}</TD>", row["SeriePago"].ToString());
                    sb.AppendFormat(@"<TD>{0}</TD>", row["FolioPago"].ToString());
                    sb.AppendFormat(@"<TD>{0}</TD>", FechaPago.ToString("dd/MM/yyyy"));
                    sb.AppendFormat(@"<TD>{0}</TD>", Convert.ToDouble(row["ImportePagado"].ToString()).ToString("C2"));
                    sb.AppendFormat(@"<TD>{0}</TD>", row["UUIDPago"].ToString());
                    sb.AppendFormat(@"<TD>{0}</TD>", row["UUIDFactura"].ToString());
                    // This format string has no placeholder, so the Environment.NewLine argument
                    // is not written. Each closing tag is followed directly by the next row's
                    // "<TR>".
                    sb.AppendFormat(@"</TR>", Environment.NewLine);
                }

                sb.AppendFormat(@"</TABLE></CENTER>{0}", Environment.NewLine);
                return sb.ToString();
            }
            catch (Exception ex)
            {
                // Any failure in building the table reaches EnviarCorreo as this wrapped
                // exception, where the row is marked as failed.
                throw new Exception(string.Format("CrearTablaDetalle: {0}", ex.Message));
            }
        }



        /// <summary>
        /// Writes the send result into the row itself. The CorreoEnviado column must accept a bool
        /// and TipoError a string. Setting values on an unchanged row changes its RowState to
        /// Modified.
        /// </summary>
        private void InsertarCorreosErroresyExistosos(DataRow row, bool enviado, string msj)
        {
            row["CorreoEnviado"] = enviado;
            row["TipoError"] = msj;
        }

        /// <summary>
        /// The background and text get the same color, so the cell's text blends into the
        /// background and only the color shows.
        /// </summary>
        private void ValidarStatusColores(RowCellStyleEventArgs e, Color ColorSatus)
        {
            e.Appearance.BackColor = ColorSatus;
            e.Appearance.ForeColor = ColorSatus;
        }

        /// <summary>
        /// ForeColor is set twice and the last assignment wins, so the cell keeps the colored
        /// background with readable black text.
        /// </summary>
        private void MarcarErrores(RowCellStyleEventArgs e, Color ColorSatus)
        {
            e.Appearance.BackColor = ColorSatus;
            e.Appearance.ForeColor = ColorSatus;
            e.Appearance.ForeColor = Color.Black;
        }

        /// <summary>
        /// Exports a grid to a file chosen by its extension and opens the file. The extension is
        /// lowercased, so "Reporte.XLSX" is handled like ".xlsx". An extension other than .xls,
        /// .xlsx or .pdf exports nothing. In that case the File.Exists check decides the outcome:
        /// an older file already at that path is opened as if it had just been exported.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, GridView DataView, GridControl GridC, bool AutoSize)
        {
            string fileExtenstion = new FileInfo(FileName).Extension.ToLowerInvariant();

            // These print options are set on the view before exporting so they apply to the
            // export. They stay on the view afterwards, and BestFitColumns also resizes the
            // columns shown on screen.
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.PrintDetails = true;
            DataView.OptionsPrint.PrintPreview = true;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            DataView.BestFitColumns();

            // The options are built with Text mode, then switched to Value on the next lines, so
            // XLSX cells hold the underlying values rather than display text. SingleFile writes
            // one file. These options are used only for .xlsx.
            DevExpress.XtraPrinting.XlsxExportOptions opt1 = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            opt1.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;
            opt1.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Value;

            switch (fileExtenstion)
            {

                case ".xls":
                    // The .xls and .pdf exports use default options, not opt1.
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName, opt1);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
            }

            // File.Exists is also true for a file that was already there before this call, so it
            // does not prove this export wrote the file.
            if (File.Exists(FileName))
            {
                try
                {
                    // Process.Start opens the file with the application associated with its
                    // extension.
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    // If opening fails, this error appears and execution still continues to the
                    // completion message below.
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                // Returning here skips the completion message, so a failed save shows only this
                // error.
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }

            // This message appears only when the file was saved.
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }
    }
}
