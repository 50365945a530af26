/*
 * A form that lists payment documents in grids, lets the user choose an email template per row,
 * sends supplier notifications by SMTP and exports grids to spreadsheet or PDF files. The user
 * picks a template with SeleccionarPlantilla, which sets the Plantilla1-6 flags on the first
 * selected row, and marks rows with SelectUnselect, which writes the Notificar column.
 * EnviarCorreo takes one row and loads the template named by its lowest-numbered set flag. It
 * fills the template's placeholders, including an HTML table that crearTablaDetalle builds from
 * the detail rows sharing the row's NoDocumentoPago, and then sends the mail. Every outcome is
 * written back into the row's CorreoEnviado and msg columns by InsertarCorreosErroresyExistosos,
 * so the grids' DataTables are the state these methods share.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using System.Data.SqlClient;
using DevExpress.XtraBars;
using System.Diagnostics;
using System.IO;
using DevExpress.XtraTab;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Collections.Generic;
using System.Text;

using DevExpress.XtraTreeList.Columns;



using LORVAVEX.EVRERA;
using System.Xml.Serialization;
using CrystalDecisions.Shared;
using DevExpress.XtraPivotGrid.ConditionalFormatting;

namespace AuditaNET.Forms.ERP
{
    public partial class xERP140010 : eBookGeneralRibbonForm
    {

        private System.ComponentModel.IContainer components;
        #region ERP
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ExportarbarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private BarButtonItem SearchbarButtonItem;
        private BarButtonItem XMLbarButtonItem;
        private BarButtonItem VerFormatoBarButtonItem;
        private BarButtonItem DescargarXMLbarButtonItem;
        private BarButtonItem DescargarPDFBarButtonItem;
        private BarButtonItem ResumenbarButtonItem;
        private BarButtonItem ExcelDetalladobarButtonItem;
        /// <summary>
        /// Detail grid; crearTablaDetalle casts its DataSource to a DataTable and filters it by
        /// NoDocumentoPago, so it must be bound to a DataTable before a mail is built.
        /// </summary>
        public DevExpress.XtraGrid.GridControl ALLgridControl;
        public DevExpress.XtraGrid.Views.Grid.GridView ALLgridView;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private GridColumn ANogridColumn;
        private GridColumn ANoDocumentogridColumn;
        private GridColumn ARFCEmpresagridColumn;
        private GridColumn AClaveProveedorgridColumn;
        private GridColumn ARFCProveedorgridColumn;
        private GridColumn ARazonSocialProvgridColumn;
        private GridColumn FechaPagogridColumn;
        private GridColumn FormaPagogridColumn;
        private GridColumn MonedagridColumn;
        private GridColumn TipoComprobantegridColumn;
        private GridColumn ATipoCambiogridColumn;
        private GridColumn AMontoPagogridColumn;
        private GridColumn ASeriePagogridColumn;
        private GridColumn AFolioPagogridColumn;
        private GridColumn AUUIDPagogridColumn;
        private GridColumn AValidarExistenciagridColumn;
        private GridColumn AValidarDatosCgridColumn;
        private GridColumn AExistenciaEmpresagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit4;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit5;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit6;
        private GridColumn AErroresgridColumn;
        private GridColumn AMensajesgridColumn;
        private GridColumn AUUIDComplementogridColumn;
        private GridColumn AFechaPagogridColumn;
        private GridColumn ARFCEmisorgridColumn;
        private GridColumn ANombreEmisorgridColumn;
        private GridColumn ARFCReceptorgridColumn;
        private GridColumn AMonedagridColumn;
        private GridColumn ASerieFacturagridColumn;
        private GridColumn AFolioFacturagridColumn;
        private GridColumn AUUIDFacturagridColumn;
        private GridColumn AMonedaDRgridColumn;
        private GridColumn AParcialidadgridColumn;
        private GridColumn ADepartamentogridColumn;
        private GridColumn AReferenciaERPgridColumn;
        private GridColumn AFechaRegistrogridColumn;
        private GridColumn AFechaFacturaciongridColumn;
        private GridColumn AImporteFacturagridColumn;
        private GridColumn AImportePagadogridColumn;
        private GridColumn ASaldoFacturagridColumn;
        private GridColumn AUUIDFacturaSATgridColumn;
        private GridColumn AFechaFacturacionSATgridColumn;
        private GridColumn AFechaTimbradoSATgridColumn;
        private GridColumn AMonedaDRSATgridColumn;
        private GridColumn AImportePagadoSATgridColumn;
        private GridColumn AImporteFacturaSATgridColumn;
        private GridColumn ADif_FacturagridColumn;
        private GridColumn ADif_PagogridColumn;
        private DevExpress.XtraBars.BarButtonItem CompararAuditbarButtonItem;
        private GridColumn AMetodoPagogridColumn;
        private GridColumn ComentariosERPGridColumn;
        private DevExpress.XtraBars.BarButtonItem VerPagosBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarButtonItem SelectButtonItem;
        private DevExpress.XtraBars.BarButtonItem UnselectButtonItem;
        private DevExpress.XtraBars.BarButtonItem NotificarbarButtonItem;
        /// <summary>
        /// SelectUnselect casts this grid's DataSource to a DataTable and writes Notificar on its
        /// rows, so the table needs a Notificar column.
        /// </summary>
        public DevExpress.XtraGrid.GridControl ReportegridControl;
        public DevExpress.XtraGrid.Views.Grid.GridView FacturasgridView;
        private GridColumn SerieFacturagridColumn;
        private GridColumn FolioFacturagridColumn;
        private GridColumn UUIDFacturagridColumn;
        private GridColumn MonedaDRgridColumn;
        private GridColumn TipoCambioDRgridColumn;
        private GridColumn MetodoPagogridColumn;
        private GridColumn ParcialidadgridColumn;
        private GridColumn DepartamentogridColumn;
        private GridColumn ReferenciaERPgridColumn;
        private GridColumn FechaRegistrogridColumn;
        private GridColumn FechaFacturaciongridColumn;
        private GridColumn ImporteFacturagridColumn;
        private GridColumn ImportePagadogridColumn;
        private GridColumn SaldoFacturagridColumn;
        private GridColumn ComentariosDetGridColumn;
        private GridColumn UUIDFacturaSATgridColumn;
        private GridColumn MonedaDRSATgridColumn;
        private GridColumn ImportePagadoSATgridColumn;
        private GridColumn ImporteFacturaSATgridColumn;
        private GridColumn Dif_FacturagridColumn;
        private GridColumn Dif_PagogridColumn;
        private GridColumn ErroresDETgridColumn;

        public string FInicio { get; set;}
        public string FFin { get; set;}

        /// <summary>
        /// SeleccionarPlantilla reads and writes cells of the first selected row through this view
        /// by field name: ValidarExistencia, ValidarDatos, Notificar and Plantilla1-6.
        /// </summary>
        public DevExpress.XtraGrid.Views.Grid.GridView ReportegridView;
        private GridColumn CorreoEnviado;
        private GridColumn NumeroColumn;
        private GridColumn NoDocumentoPagoColumn;
        private GridColumn RFCEmisorColumn;
        private GridColumn ClaveProveedorColumn;
        private GridColumn RFCProveedorColumn;
        private GridColumn RazonSocialProveedorColumn;
        private GridColumn FechaPagoColumn;
        private GridColumn FormaPagoColumn;
        private GridColumn MonedaColumn;
        private GridColumn TipoComprobanteColumn;
        private GridColumn TipoCambioColumn;
        private GridColumn MontoPagoColumn;
        private GridColumn SeriePagoColumn;
        private GridColumn FolioPagoColumn;
        private GridColumn UUIDPagoColumn;
        private GridColumn MetodoPagoERPGridColumn;
        private GridColumn ValidarExistencia;
        private GridColumn ValidarDatos;
        private GridColumn ExistEmpresaColumn;
        private GridColumn NotificarColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit8;
        private GridColumn CorreoProveedorGridColumn1;

        /// <summary>
        /// One of six flag columns; after SeleccionarPlantilla at most two are set on the selected
        /// row (the chosen one and its partner), and EnviarCorreo uses the lowest-numbered set
        /// flag.
        /// </summary>
        private GridColumn Plantilla1;
        private GridColumn Plantilla2;
        private GridColumn Plantilla3;
        private GridColumn Plantilla4;
        private GridColumn Plantilla5;
        private GridColumn Plantilla6;
        private GridColumn ErroresColumn;
        private GridColumn msgColumn;
        private GridColumn UUIDComplementoSATgridColumn;
        private GridColumn FechaPagoSATgridColumn;
        private GridColumn RFCEmisorSATgridColumn;
        private GridColumn RFCReceptorSATgridColumn;
        private GridColumn MonedaSATgridColumn;
        private GridColumn MontoPagoSATGridColumn;
        private GridColumn NombreEmisorSATgridColumn;
        private GridColumn FechaFacturacionSATgridColumn;
        private GridColumn FechaTimbradoSATgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit7;
        private GridColumn MetodoPagoSATgridColumn;
        #endregion
        #region Metodos
        public xERP140010()
        {
            // Creates the controls declared above; the other methods assume the grids and views
            // exist.
            InitializeComponent();

        }
        /// <summary>
        /// Builds and sends one notification for a payment row, then records the result in the row;
        /// a missing template flag or missing address is recorded and the method returns without
        /// sending, and any exception is recorded before being rethrown.
        /// </summary>
        private void EnviarCorreo(DataRow row)
        {
            try
            {
                int No = Convert.ToInt32(row["No"]);
                CLS_EmailTemplateInfo plantilla = new CLS_EmailTemplateInfo();
                CLS_EmailTemplate plantillaBAL = new CLS_EmailTemplate();
                                                            
               
                LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration  cl = new LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration();
                // Holds the stored SMTP server, port, login, password and SSL setting that the
                // send call below uses.
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo Info = cl.GetConfig();
                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo config = new LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo();
             

                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL cia = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                // Only the company's RazonSocial is used, to fill @Empresa.
                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo Company = cia.GetCompaniaInfo();

                // Flags are tested in order 1 to 6 and the first true one wins; the string form
                // goes through Convert.ToBoolean, so "True"/"False" in any case work, while an
                // empty value such as DBNull's throws FormatException and ends in the catch.
                if (Convert.ToBoolean(row["Plantilla1"].ToString()))
                {
                    plantilla = plantillaBAL.GetEmailTemplate("Plantilla ERP 1");
                }
                else if (Convert.ToBoolean(row["Plantilla2"].ToString()))
                {
                    plantilla = plantillaBAL.GetEmailTemplate("Plantilla ERP 2");
                }
                else if (Convert.ToBoolean(row["Plantilla3"].ToString()))
                {
                    plantilla = plantillaBAL.GetEmailTemplate("Plantilla ERP 3");
                }
                else if (Convert.ToBoolean(row["Plantilla4"].ToString()))
                {
                    plantilla = plantillaBAL.GetEmailTemplate("Plantilla ERP 4");
                }
                else if (Convert.ToBoolean(row["Plantilla5"].ToString()))
                {
                    plantilla = plantillaBAL.GetEmailTemplate("Plantilla ERP 5");
                }
                else if (Convert.ToBoolean(row["Plantilla6"].ToString()))
                {
                    plantilla = plantillaBAL.GetEmailTemplate("Plantilla ERP 6");
                }
                else
                {                   
                    // No flag set means no template, so the failure is recorded and nothing is
                    // sent.
                    InsertarCorreosErroresyExistosos(row, false, "No se selecciono plantilla");
                    return;
                }
                                
                string body = plantilla.Body;


                List<string> mailto = new List<string>();
                var recipients = string.Empty;



                // Only null and DBNull are rejected here; an empty string passes and is split like
                // any other value.
                if(row["CorreoProveedor"] == null || row["CorreoProveedor"] == DBNull.Value)
                {
                    InsertarCorreosErroresyExistosos(row, false, "Correo no Definido");
                    return;
                }

                foreach (String s in row["CorreoProveedor"].ToString().Split(';'))
                {
                    mailto.Add(s.Trim());
                }

                // The amount in words comes from the same MontoPago value that @monto shows.
                var MontotoLetra = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(Convert.ToDouble(row["MontoPago"]));

                // string.Replace is ordinal and case-sensitive and replaces every occurrence, so a
                // template must spell the placeholders exactly as written here.
                body = body.Replace("@Empresa", Company.RazonSocial);
                body = body.Replace("@tabla", crearTablaDetalle(row));
                // N2 uses the current culture with two decimals, and a space is appended; under
                // en-US, 1234.5 becomes "1,234.50 ".
                body = body.Replace("@monto", $"{Convert.ToDouble(row["MontoPago"].ToString()).ToString("N2")} ");
                // FechaPago is parsed from its text with the current culture and written as
                // day/month/year.
                body = body.Replace("@FechaPago", Convert.ToDateTime(row["FechaPago"].ToString()).ToString("dd/MM/yyyy"));
                body = body.Replace("@letra", MontotoLetra);

                plantilla.Body = body;
                
                            
                config = Info;
                // SmtpLogin and Subject each fill two argument positions; the call runs
                // synchronously, so a send failure surfaces here as an exception.
                CLS_Email.SendEmailMessage(config.SmtpServer, config.SmtpPort, config.SmtpLogin, config.SmtpPass, config.SmtpLogin, plantilla.Subject, mailto, plantilla.Subject, plantilla.Body, false, true, null, config.SmtpSSL);
                // Success is recorded only after the send call returns without throwing.
                InsertarCorreosErroresyExistosos(row, true, "Correo Enviado");
              
            }
            catch (Exception ex)
            {
                // The row is marked as failed first, then the error is rethrown with the method
                // name in front; only the message text travels, not the original exception.
                InsertarCorreosErroresyExistosos(row, false, "Error al enviar correo");
                throw new Exception($"EnviarCorreo: {ex.Message}");
            }
        }

        private string crearTablaDetalle(DataRow complemento)
        {
            try
            {
                StringBuilder Tabla = new StringBuilder();
                int encabezado = 1;

                // Single quotes are doubled for the DataTable filter syntax, so a value O'Neil
                // becomes NoDocumentoPago='O''Neil'; with no matches the array is empty.
                var DetComplementoArray = ((DataTable)ALLgridControl.DataSource).Select($"NoDocumentoPago='{complemento["NoDocumentoPago"].ToString().Replace("'", "''")}'");



                // encabezado is always 1 here, so the header row is always written; with zero
                // matching rows the result is a header-only table.
                if (encabezado != 0)
                {
                    Tabla.AppendFormat("<CENTER><TABLE BORDER='0' WIDTH=1568><tr bgcolor='#6699FF'>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=148>Empresa</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=115>Fecha Factura</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=67>Moneda</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=132>Importe Factura</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=162>Documento Pago</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=162>Serie Pago</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=162>Folio Pago</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=120>Fecha de Pago</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=109>Importe Pagado</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=457>UUIDPAGO</TD>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD WIDTH=457>UUIDFactura</TD>{0}", Environment.NewLine);

                    Tabla.AppendFormat("</tr>{0}", Environment.NewLine);
                }
                foreach (var value in DetComplementoArray)
                {
                    // Both dates are parsed from text with the current culture; an empty or
                    // unparsable value throws and is rethrown with this method's name in front.
                    DateTime FacturadoFecha = Convert.ToDateTime(value["FechaFacturacion"].ToString());
                    DateTime PagadoFecha = Convert.ToDateTime(value["FechaPago"].ToString());
                    Tabla.AppendFormat("<TR>{0}", Environment.NewLine);
                    Tabla.AppendFormat("<TD>{0}</TD>", value["RazonSocial"].ToString());
                    Tabla.AppendFormat("<TD>{0}</TD>", FacturadoFecha.ToString("dd/MM/yyyy"));
                    Tabla.AppendFormat("<TD>{0}</TD>", value["Moneda"].ToString());
                    // C2 applies the current culture's currency format; under en-US, 1500 becomes
                    // "$1,500.00".
                    Tabla.AppendFormat("<TD>{0}</TD>", Convert.ToDouble(value["ImporteFactura"].ToString()).ToString("C2"));
                    Tabla.AppendFormat("<TD>{0}</TD>", value["NoDocumentoPago"].ToString());
                    Tabla.AppendFormat("<TD>{0}</TD>", value["SeriePago"].ToString());
                    Tabla.AppendFormat("<TD>{0}</TD>", value["FolioPago"].ToString());
                    Tabla.AppendFormat("<TD>{0}</TD>", PagadoFecha.ToString("dd/MM/yyyy"));
                    Tabla.AppendFormat("<TD>{0}</TD>", Convert.ToDouble(value["ImportePagado"].ToString()).ToString("C2"));
                    Tabla.AppendFormat("<TD>{0}</TD>", value["UUIDPago"].ToString());
                    Tabla.AppendFormat("<TD>{0}</TD>", value["UUIDFactura"].ToString());
                    Tabla.AppendFormat("</TR>", Environment.NewLine);
                }
                // Closes the table whether or not any detail rows were written.
                Tabla.AppendFormat("</TABLE></CENTER>{0}", Environment.NewLine);
                return Tabla.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception($"CrearTablaDetalle: {ex.Message}");
            }
        }
        /// <summary>
        /// Writes the outcome into the row's CorreoEnviado and msg columns, so the row's table must
        /// have both; every exit path of EnviarCorreo goes through here.
        /// </summary>
        private void InsertarCorreosErroresyExistosos(DataRow row, bool enviado, string msj)
        {

            row["CorreoEnviado"] = enviado;
            row["msg"] = msj;

        }
        /// <summary>
        /// Back and fore colours are the same, so any cell text is hidden and the cell shows only
        /// the status colour.
        /// </summary>
        private void ValidarStatusColores(RowCellStyleEventArgs e, Color ColorSatus)
        {
            e.Appearance.BackColor = ColorSatus;
            e.Appearance.ForeColor = ColorSatus;
        }

        /// <summary>
        /// The second ForeColor assignment overrides the first, so the cell takes the status
        /// background with black, readable text.
        /// </summary>
        private void MarcarErrores(RowCellStyleEventArgs e, Color ColorSatus)
        {
            e.Appearance.BackColor = ColorSatus;
            e.Appearance.ForeColor = ColorSatus;
            e.Appearance.ForeColor = Color.Black;
        }

        /// <summary>
        /// Exports a grid to the file named, choosing the format from the extension. Only .xls,
        /// .xlsx and .pdf write a file, in any letter case.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, DevExpress.XtraGrid.GridControl GridC, bool AutoSize)
        {
            // Lower-casing lets ".XLSX" or ".Pdf" reach the matching case below.
            string ofileextension = new System.IO.FileInfo(FileName).Extension.ToLowerInvariant();

            // These print options are set on the view itself and stay in effect after the export.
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

            // The Text mode given to the constructor is replaced by Value two lines below, so xlsx
            // cells get the raw values rather than the display text.
            var _optionsEx = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            _optionsEx.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;
            _optionsEx.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Value;
            // Any other extension matches no case and nothing is written.
            switch (ofileextension)
            {
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName, _optionsEx);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
            }

            // Only the file's presence is checked, so a file already at that path counts as saved
            // even when no export ran.
            if (File.Exists(FileName))
            {
                try
                {
                    // A failure to open the file shows its own message but still goes on to the
                    // completion message.
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;

            }

            // This message is shown only when the file was saved.
            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);

        }


        /// <summary>
        /// Applies template choice Plantilla (1 to 6) to the first selected row only, pairing flags
        /// 1 with 4, 2 with 5 and 3 with 6.
        /// </summary>
        private void SeleccionarPlantilla(int Plantilla)
        {
            try
            {
                // With no row selected the method throws, and the catch rethrows with the method
                // name in front.
                int[] SelectedRow = ReportegridView.GetSelectedRows();
                if (SelectedRow.Length == 0)
                {
                    throw new Exception("Se esperaba que se seleccionara una fila");
                }

                // When both validation cells read "V", Plantilla becomes 0, so Notificar and all
                // six flags are cleared; a null cell here throws NullReferenceException.
                if (ReportegridView.GetRowCellValue(SelectedRow[0], "ValidarExistencia").ToString() == "V" && ReportegridView.GetRowCellValue(SelectedRow[0], "ValidarDatos").ToString() == "V")
                {
                    Plantilla = 0;
                    ReportegridView.SetRowCellValue(SelectedRow[0], "Notificar", false);
                }

                // Clears every flag except the chosen one; for Plantilla 0 all six are cleared.
                if (Plantilla != 1) ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla1", false);
                if (Plantilla != 2) ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla2", false);
                if (Plantilla != 3) ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla3", false);
                if (Plantilla != 4) ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla4", false);
                if (Plantilla != 5) ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla5", false);
                if (Plantilla != 6) ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla6", false);

                // If the chosen flag is set, its partner is set again; choosing 5 with Plantilla5
                // checked leaves 2 and 5 set, and EnviarCorreo then loads "Plantilla ERP 2". If
                // the chosen flag is clear, all six end up clear.
                switch (Plantilla)
                {
                    case 1:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(SelectedRow[0], "Plantilla1")))
                        {
                            ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla4", true);
                        }
                        break;
                    case 2:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(SelectedRow[0], "Plantilla2")))
                        {
                            ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla5", true);
                        }

                        break;
                    case 3:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(SelectedRow[0], "Plantilla3")))
                        {
                            ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla6", true);
                        }
                        break;
                    case 4:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(SelectedRow[0], "Plantilla4")))
                        {
                            ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla1", true);
                        }
                        break;
                    case 5:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(SelectedRow[0], "Plantilla5")))
                        {
                            ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla2", true);
                        }
                        break;
                    case 6:
                        if (Convert.ToBoolean(ReportegridView.GetRowCellValue(SelectedRow[0], "Plantilla6")))
                        {
                            ReportegridView.SetRowCellValue(SelectedRow[0], "Plantilla3", true);
                        }
                        break;

                }



            }
            catch (Exception ex)
            {
                // Adds the method name to the message; the original exception is not carried
                // along.
                throw new Exception($"SeleccionarPlantilla: {ex.Message}");
            }
        }
        /// <summary>
        /// Sets Notificar to the given value on every row of the underlying DataTable, including
        /// rows a grid filter hides; the DataSource must be a DataTable, or the cast throws.
        /// </summary>
        private void SelectUnselect(bool value)
        {
            try
            {
                DataRowCollection drFiltered = ((DataTable)ReportegridControl.DataSource).Rows;
                foreach (DataRow drRow in drFiltered)
                {
                    drRow["Notificar"] = value;
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"SelectUnselect: {ex.Message}");
            }
        }
        #endregion

        #region Eventos
        /// <summary>
        /// Shows the form name in the status item and fits both views' columns to their content.
        /// </summary>
        private void xERP140010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                this.ReportegridView.BestFitColumns();
                this.FacturasgridView.BestFitColumns();
                
            }
            catch (Exception ex)
            {
                // Errors are shown rather than rethrown, so the form still opens.
                MessageBox.Show($"xERP140010_Load: {ex.Message}");
            }

        }
       


        private void NotificarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
        }
        #endregion
    }


}
