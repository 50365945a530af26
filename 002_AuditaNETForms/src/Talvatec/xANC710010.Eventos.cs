/*
 * Queries invoice header records for a date range and filters, shows them in a grid one day per
 * page, and acts on the rows the user has checked. Loading runs on a worker thread started through
 * CallBack.RunMethod, and LoadInfoPN reports back to the form only through CallBack.FireEvent step
 * codes, which the form handles elsewhere. The Prev and Next buttons reuse the last loaded day in
 * glob_FechaActual and move it by one day. The row actions (view XML, view payment, download XML
 * or PDF) look up the project for each row by the month and year of its invoice date and call
 * VerifySelectProject(ProjectId) in finally to go back to the form's own project. Most handlers
 * use bEnableEvents as a re-entry guard that is cleared while they run and set again in finally.
 */
using System;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;
using System.Web.UI;
using System.Windows.Forms;
using AuditaNET.Classes;
using ClosedXML.Excel;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using DevExpress.Data;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraLayout;
using DevExpress.XtraRichEdit;
using DevExpress.XtraRichEdit.Fields;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.Interfaces;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using IWorksheet = SpreadsheetGear.IWorksheet;
namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010 : eBookGeneralRibbonForm
    {
        #region Metodos

        /// <summary>
        /// Picks the project from the month and year of Fecha_inicial and the company RFC, then
        /// asks CLS_gMaestraSAT_BAL for the header rows matching the filters. It returns null
        /// unless CurrentSatellite is AuditaNET. LoadInfoPN treats null the same as an empty table.
        /// Any exception is thrown again as a new Exception whose message is prefixed with
        /// "CargaReporte:", and only the original message carries over.
        /// </summary>
        DataTable CargaReporte(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor)
        {
            try
            {
                // Only the start date picks the project, so a range that crosses months uses the
                // project of its first month.
                string connection_aux = CLS_Proyectos.VerifySelectProject(Fecha_inicial.Month, Fecha_inicial.Year, CompanyInfo.Rfc);
                // An empty or blank answer means no project matches that period, so the form's own
                // ProjectId is selected again and the default book connection is used.
                if (string.IsNullOrWhiteSpace(connection_aux))
                {
                    CLS_Proyectos.VerifySelectProject(ProjectId);
                    connection_aux = CONFIG.CONN_STRING_BOOK;
                }
                DataTable Datos = new DataTable();
                Datos = null;
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_gMaestraSAT_BAL oServiceProvider = new CLS_gMaestraSAT_BAL {  };
                    Datos = oServiceProvider.GetEncabezadoComprobantesSAT(Fecha_inicial, fecha_final, origen, TDocumento, RFCEmisor, RFCReceptor);
                }
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new CLS_gMaestraBAL { };
                }
                return Datos;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargaReporte:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Loads header rows for the UUIDs in UuidList, passed to
        /// GetEncabezadoComprobantesSATByUuid as one string. Unlike CargaReporte, it does not
        /// choose a project by period. It returns null unless CurrentSatellite is AuditaNET, and it
        /// wraps errors with the same "CargaReporte:" prefix.
        /// </summary>
        DataTable CargaReporteByUuid(string UuidList)
        {
            try
            {
                string connection_aux = CONFIG.CONN_STRING_BOOK;
                DataTable Datos = new DataTable();
                Datos = null;
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_gMaestraSAT_BAL oServiceProvider = new CLS_gMaestraSAT_BAL {  };
                    Datos = oServiceProvider.GetEncabezadoComprobantesSATByUuid(UuidList);
                }
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new CLS_gMaestraBAL { };
                }
                return Datos;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargaReporte:{0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs on the worker thread, so it never touches controls directly. Each UI change is sent
        /// as a CallBack step code, in this order: status message, LOADGRID with null to clear the
        /// grid, WAITGRID overlay, STARTTIMER, query, LOADGRID with the result, SETPAGE,
        /// NOWAITGRID. The finally block always sends STOPTIMER and then FINALLY, even after an
        /// ERROR step, so the form can stop the elapsed-time display and re-enable itself.
        /// </summary>
        private void LoadInfoPN(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor, string Numero_pagina)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STARTTIMER" });
                // Writes the shared Datos field from the worker thread. The grid only sees the
                // result through the LOADGRID step sent below.
                Datos = CargaReporte(Fecha_inicial, fecha_final, origen, TDocumento, RFCEmisor, RFCReceptor);
                // A null or empty result only adds an MSSGBX notice naming the start date. Loading
                // still goes on, so the grid is filled with the empty or null table and the page
                // number still advances.
                if (Datos != null && Datos.Rows.Count > 0) { }
                else { CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "MSSGBX", StrValue = string.Format("El dia {0} no contiene información", new Object[] { Fecha_inicial.ToShortDateString() }) }); }
                // The day is stored even when it has no rows, so the next Prev or Next click steps
                // from this day rather than from the last day that had data.
                glob_FechaActual = Fecha_inicial;
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = Datos });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETPAGE", StrValue = Numero_pagina.ToString() });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = ex.Message });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STOPTIMER" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINALLY" });
            }
        }

        #endregion

        #region TimerGen
        /// <summary>
        /// Shows the elapsed time of the sTpW stopwatch on the splash as HH:MM:SS, adding a leading
        /// zero to one-digit parts. For example, 3,725,000 ms gives 1 h 2 min 5 s and is shown as
        /// 01:02:05. Days are not shown, so 25 hours appears as 01. Application.DoEvents lets the
        /// splash repaint between ticks.
        /// </summary>
        private void timer1_Tick(Object sender, EventArgs e)
        {
            // ElapsedMilliseconds is a long, and the cast to int wraps once it passes int.MaxValue
            // milliseconds, which is about 24.8 days.
            TimeSpan ts_aux = new TimeSpan(0, 0, 0, 0, (int)sTpW.ElapsedMilliseconds);
            string str_Hour = ts_aux.Hours.ToString().Length < 2 ? string.Format("0{0}", ts_aux.Hours.ToString()) : ts_aux.Hours.ToString();
            string str_Min = ts_aux.Minutes.ToString().Length < 2 ? string.Format("0{0}", ts_aux.Minutes.ToString()) : ts_aux.Minutes.ToString();
            string str_Sec = ts_aux.Seconds.ToString().Length < 2 ? string.Format("0{0}", ts_aux.Seconds.ToString()) : ts_aux.Seconds.ToString();
            Splash.SetDescription(string.Format("Tiempo transcurrido: {0}:{1}:{2} -Consultando...", str_Hour, str_Min, str_Sec));
            Application.DoEvents();
        }
        #endregion


        #region Botones-Cambios Página

        /// <summary>
        /// Steps back one day and one page number. It does nothing while a CallBack worker thread
        /// is still alive or when the page is already 1. For example, page 3 showing day D loads
        /// day D-1 alone, with the same date as start and end, and sets the page to 2. Non-numeric
        /// page text makes Convert.ToInt32 throw, and the catch shows the error in a message box.
        /// </summary>
        private void PrevsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (CallBack.ThreadToRun == null || !CallBack.ThreadToRun.IsAlive)
                {
                    if (Convert.ToInt32(PagetextEdit.Text) > 1)
                    {
                        int page = (Convert.ToInt32(PagetextEdit.Text) - 1);
                        var f_inicial = this.Glob_F_Inicial;
                        var f_final = this.Glob_F_Final;
                        DateTime fBusqueda = glob_FechaActual.AddDays(-1);
                        // Filter values are read into locals here on the UI thread because the
                        // lambda below runs on the worker thread.
                        string origen = OrigenbuttonEdit.Text;
                        string tipoDocumento = TipoDocumentobuttonEdit.Text;
                        string RFCEmisor = RFCEmisortextEdit.Text;
                        string RFCReceptor = RFCReceptortextEdit.Text;
                        // Start and end date are the same, so each page holds exactly one day.
                        Thread oServiceProvider = new Thread(() => { LoadInfoPN(fBusqueda, fBusqueda, origen, tipoDocumento, RFCEmisor, RFCReceptor, page.ToString()); });
                        CallBack.RunMethod(oServiceProvider);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("PrevsimpleButton_Click: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Steps forward one day and one page number, under the same guard against a running worker
        /// thread. The page must be positive and must differ from TotalTextEdit. For example, page
        /// 5 of 5 shows the limit message and stops, while page 4 of 5 loads day D+1 as page 5.
        /// </summary>
        private void NextsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (CallBack.ThreadToRun == null || !CallBack.ThreadToRun.IsAlive)
                {
                    if (Convert.ToInt32(PagetextEdit.Text) > 0)
                    {
                        // Both texts are parsed as integers, so a non-numeric total also throws
                        // and is reported by the catch.
                        if (Convert.ToInt32(PagetextEdit.Text) == Convert.ToInt32(TotalTextEdit.Text))
                        {
                            MessageBox.Show("Límite de páginas alcanzado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                        var f_inicial = this.Glob_F_Inicial;
                        var f_final = this.Glob_F_Final;
                        int page = (Convert.ToInt32(PagetextEdit.Text) + 1);
                        // The next day is worked out from the day last loaded, not from the date
                        // pickers.
                        DateTime fBusqueda = glob_FechaActual.AddDays(1);
                        string origen = OrigenbuttonEdit.Text;
                        string tipoDocumento = TipoDocumentobuttonEdit.Text;
                        string RFCEmisor = RFCEmisortextEdit.Text;
                        string RFCReceptor = RFCReceptortextEdit.Text;
                        Thread oServiceProvider = new Thread(() => { LoadInfoPN(fBusqueda, fBusqueda, origen, tipoDocumento, RFCEmisor, RFCReceptor, page.ToString()); });
                        CallBack.RunMethod(oServiceProvider);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("NextsimpleButton_Click: {0}", ex.Message));
            }
        }
        #endregion

        #region EventButton
        /// <summary>
        /// Clears bEnableEvents while the "AYUDA-TipoComprobante" help runs so that events raised
        /// by CargaAyuda do not re-enter this handler. The finally block turns events back on even
        /// if the help throws.
        /// </summary>
        private void TipoDocumentobuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    this.CargaAyuda(sender, "AYUDA-TipoComprobante");
                }
                catch (Exception exo)
                {
                    MessageBox.Show(exo.Message);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        private void OrigenbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            // Runs only when events are enabled and the button edit itself is enabled.
            if (this.bEnableEvents && OrigenbuttonEdit.Enabled)
            {
                this.bEnableEvents = false;
                try
                {
                    
                }
                catch (Exception exo)
                {
                    MessageBox.Show(exo.Message);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }
        #endregion

        #region EventBarButton

        /// <summary>
        /// Opens the viewer form for the first checked row only, even when several rows are
        /// checked. Nothing is shown when no row is checked or when the grid has no "ID" column,
        /// because gMaestraInfo then stays null. The finally block always goes back to the form's
        /// project and clears the checks, so the user must check rows again after each view.
        /// </summary>
        private void ViewXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo gMaestraInfo = null;
                        DataRowView drv = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        GridColumn col = gridView1.Columns["ID"];
                        if (col != null)
                        {
                            // The invoice date of the row chooses the project, so rows from
                            // different months read from different projects.
                            DateTime dt = Convert.ToDateTime(drv["FECHA FACTURACION"]);
                            string connection_aux = CLS_Proyectos.VerifySelectProject(dt.Month, dt.Year, CompanyInfo.Rfc);
                            if (string.IsNullOrWhiteSpace(connection_aux))
                            {
                                CLS_Proyectos.VerifySelectProject(ProjectId);
                                connection_aux = CONFIG.CONN_STRING_BOOK;
                            }
                            CLS_gMaestraSAT_BAL oServiceProvider = new CLS_gMaestraSAT_BAL {  };
                            // Both the entity ID and the period come from the first checked row.
                            gMaestraInfo = oServiceProvider.GetEntityObjects(Convert.ToInt32(drv["ID"]));
                            // A uuid longer than 36 characters, the length of a standard
                            // hyphenated UUID text, has its XML fetched separately through
                            // GetGenericXML.
                            if (gMaestraInfo.uuid.Length > 36) { gMaestraInfo.XML = oServiceProvider.GetGenericXML(gMaestraInfo.uuid); }
                        }
                        if (gMaestraInfo != null)
                        {
                            // The using block disposes the viewer after its modal dialog closes.
                            using (xANV100010 oMainForm = new xANV100010())
                            {
                                oMainForm.gMaestraInfo = gMaestraInfo;
                                oMainForm.ShowDialog();
                            }
                        }
                    }
                }
                catch (Exception ex2)
                {
                    MessageBox.Show(ex2.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    CLS_Proyectos.VerifySelectProject(ProjectId);
                    TempGridCheckMarkSelection.ClearSelection();
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Asks the "VERPAGO" menu option to show the first checked row. It needs a non-empty UUID
        /// and throws "No se encontró el UUID" otherwise, which the catch shows as a message. The
        /// project comes from the invoice date. When GetProjectId returns 0, the form's own
        /// ProjectId is used. The option receives two parameters in this order: the UUID, then a
        /// "[ProjectId=n]" string.
        /// </summary>
        private void ViewRPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        DataRowView drv = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                        if (drv == null)
                        {
                            MessageBox.Show("Debe seleccionar un xml para poder visualizarlo.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                        if (drv["UUID"] == DBNull.Value || string.IsNullOrEmpty(drv["UUID"].ToString())) throw new Exception("No se encontró el UUID");
                        DateTime dt = Convert.ToDateTime(drv["FECHA FACTURACION"]);
                        var projectId = CLS_Proyectos.GetProjectId(dt.Month, dt.Year, CompanyInfo.Rfc);
                        if (projectId == 0)
                            projectId = Convert.ToInt32(ProjectId);
                        CLS_MenuOptions oMenu = new CLS_MenuOptions("VERPAGO");
                        oMenu.ParameterList.Add(Convert.ToString(drv["UUID"]));
                        oMenu.ParameterList.Add(string.Format("[ProjectId={0}]",projectId));
                        oMenu.PerformOption();
                    }
                }
                catch (Exception ex2)
                {
                    MessageBox.Show(ex2.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    CLS_Proyectos.VerifySelectProject(ProjectId);
                    this.TempGridCheckMarkSelection.ClearSelection();
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Saves the XML of every checked row into a folder the user picks. Each file is named
        /// after the uuid with ".xml", so a second file with the same uuid replaces the first. Rows
        /// are handled in selection order. Each row switches to the project of its invoice month
        /// and builds a CLS_gMaestraSAT_BAL with that connection, and each saved file adds an entry
        /// to the SAT log.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog Fol = new FolderBrowserDialog();
                        Fol.ShowDialog();
                        // A new FolderBrowserDialog starts with an empty SelectedPath, and
                        // cancelling leaves it empty, so this test is how cancellation is
                        // detected.
                        if(!string.IsNullOrEmpty(Fol.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = null;
                                DataRowView drv = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                DateTime dt = Convert.ToDateTime(drv["FECHA FACTURACION"]);
                                string connection_aux = CLS_Proyectos.VerifySelectProject(dt.Month, dt.Year, CompanyInfo.Rfc);
                                if (string.IsNullOrWhiteSpace(connection_aux))
                                {
                                    CLS_Proyectos.VerifySelectProject(ProjectId);
                                    connection_aux = CONFIG.CONN_STRING_BOOK;
                                }
                                CLS_gMaestraSAT_BAL oServiceProvider = new CLS_gMaestraSAT_BAL { ConnectionString = connection_aux};
                                gMaestraInfo = oServiceProvider.GetEntityObjects(Convert.ToInt32(drv["ID"]));
                                if (gMaestraInfo.uuid.Length > 36) { gMaestraInfo.XML = oServiceProvider.GetGenericXML(gMaestraInfo.uuid); }
                                if (gMaestraInfo != null)
                                {
                                    string str_Aux = gMaestraInfo.XML.Trim();
                                    // Removes whitespace between tags only, after trimming the
                                    // ends. For example, "<a>\n  <b>" becomes "<a><b>", while text
                                    // inside elements is left unchanged.
                                    str_Aux = Regex.Replace(str_Aux, @">\s+<", "><");
                                    // StreamWriter with a path overwrites an existing file of the
                                    // same name.
                                    StreamWriter oStreamWriter = new StreamWriter(Path.Combine(Fol.SelectedPath, string.Format("{0}.xml", gMaestraInfo.uuid)));
                                    oStreamWriter.Write(str_Aux);
                                    oStreamWriter.Close();
                                    // The log entry names the file as Serie-Folio.xml, even though
                                    // the file on disk is named after the uuid.
                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio),
                                                                            string.Empty, 0, "Descarga OK", gMaestraInfo.Origen, string.Empty);
                                }
                            }
                        }
                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                catch (Exception ex2)
                {
                    MessageBox.Show(ex2.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    CLS_Proyectos.VerifySelectProject(ProjectId);
                    TempGridCheckMarkSelection.ClearSelection();
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes one PDF per checked row, named after its uuid, into the chosen folder. A row that
        /// has a stored PDF attachment (IdPDF &gt; 0) gets those bytes. Any other row is rendered
        /// from a Crystal report, which is the payroll-receipt report when Origen is "Recibos de
        /// Nómina" and the invoice report otherwise. A QR code is built under key 99 for the row
        /// before export and deleted after it. Unlike the other row actions, the checked rows stay
        /// checked afterwards.
        /// </summary>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog fol = new FolderBrowserDialog();
                        fol.ShowDialog();
                        if(!string.IsNullOrEmpty(fol.SelectedPath))
                        {
                            Splash.Show("Espere un momento", "Exportando PDF");
                            CLS_ReportBAL oReport = new CLS_ReportBAL {  };
                            // These lookups use the default connection and are only used to find
                            // the .rpt paths under the RPT folder of the startup path. The paths
                            // are then reused for every row.
                            CLS_ReportInfo oReportInfo = oReport.GetReport(ReportNamegComprobante);
                            CLS_ReportInfo oReportInfoPayment = oReport.GetReport(ReportNamegRecibos);
                            string pathReportPayment = oReport.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), oReportInfoPayment.Id);
                            string pathReport = oReport.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), oReportInfo.Id);
                            ReportDocument rptCurrentPayment = CLS_Report.LoadRPT(pathReportPayment, null);
                            ReportDocument rptCurrent = CLS_Report.LoadRPT(pathReport, null);
                            try
                            {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                Splash.SetDescription(string.Format("{0} de {1}",i+1,TempGridCheckMarkSelection.SelectedCount));
                                DataRowView drv = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                DateTime dt = Convert.ToDateTime(drv["FECHA FACTURACION"]);
                                string connection_aux = CLS_Proyectos.VerifySelectProject(dt.Month, dt.Year, CompanyInfo.Rfc);
                                if (string.IsNullOrWhiteSpace(connection_aux))
                                {
                                    CLS_Proyectos.VerifySelectProject(ProjectId);
                                    connection_aux = CONFIG.CONN_STRING_BOOK;
                                }
                                oReport = new CLS_ReportBAL { ConnectionString = connection_aux};
                                oReportInfo = oReport.GetReport(ReportNamegComprobante);
                                oReportInfoPayment = oReport.GetReport(ReportNamegRecibos);
                                // Both report documents are closed and disposed before being
                                // reloaded with the row's connection, so each row's export reads
                                // from its own project's database.
                                if (rptCurrentPayment != null) { rptCurrentPayment.Close(); rptCurrentPayment.Dispose(); rptCurrentPayment = null; }
                                if (rptCurrent != null) { rptCurrent.Close(); rptCurrent.Dispose(); rptCurrent = null; }
                                rptCurrentPayment = CLS_Report.LoadRPT(pathReportPayment, null, connection_aux);
                                rptCurrent = CLS_Report.LoadRPT(pathReport, null, connection_aux);
                                CLS_gMaestraSAT_BAL oServiceProviderg = new CLS_gMaestraSAT_BAL {   };
                                Splash.SetDescription(string.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                CLS_gMaestraInfo gMaestraInfo = oServiceProviderg.GetEntityObjects(Convert.ToInt32(drv["ID"]));
                                string pdfName = string.Format("{0}.PDF", gMaestraInfo.uuid);
                                string fileSave = Path.Combine(fol.SelectedPath, pdfName);
                                CLS_QRCodeBAL qC = new CLS_QRCodeBAL {   };
                                CLS_gComproanteSAT_BAL oDataSerivceResult = new CLS_gComproanteSAT_BAL {   };
                                CLS_gComprobanteInfo oInfo = oDataSerivceResult.GetEntityObject(gMaestraInfo.ID);
                                // The QR code is only built when the comprobante detail exists,
                                // because it needs that detail's SelloCFD. DeleteQRCode below runs
                                // in both cases with the same key 99 and ID.
                                if (oInfo != null)
                                    qC.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, oInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);

                                if (gMaestraInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo oFileAttachPdfAux = new CLS_FileAttachInfo {   };
                                    CLS_FileAttach oFileAttachBAL = new CLS_FileAttach();
                                    oFileAttachPdfAux = oFileAttachBAL.GetFileAttach(gMaestraInfo.IdPDF,true);
                                    if (oFileAttachPdfAux != null && oFileAttachPdfAux.Id > 0)
                                    {
                                        CLS_FileAccess.WriteFile(fileSave, oFileAttachPdfAux.FileData);
                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}-{1}.PDF", gMaestraInfo.Serie, gMaestraInfo.Folio),
                                                                    string.Empty, 0, "Descarga OK", gMaestraInfo.TipoComprobante, string.Empty);
                                    }
                                }
                                else
                                {
                                    ReportDocument rptCurrentAux = null;
                                    // Both sides are trimmed before an ordinal comparison, so case
                                    // or inner spacing differences send the row to the invoice
                                    // report.
                                    if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        rptCurrentAux = rptCurrentPayment;
                                    else
                                        rptCurrentAux = rptCurrent;
                                    // The report is filtered to this one row by passing its ID as
                                    // text to the @gMaestraIds parameter before exporting.
                                    rptCurrentAux.SetParameterValue("@gMaestraIds", gMaestraInfo.ID.ToString());
                                    rptCurrentAux.ExportToDisk(ExportFormatType.PortableDocFormat, fileSave);
                                }

                                qC.DeleteQRCode(99, gMaestraInfo.ID);
                                // Both reports are closed, disposed and set to null after each
                                // row. The inner finally then only has to clean up documents left
                                // open when an exception stops the loop partway.
                                rptCurrentPayment.Close();
                                rptCurrentPayment.Dispose();
                                rptCurrentPayment = null;
                                rptCurrent.Close();
                                rptCurrent.Dispose();
                                rptCurrent = null;
                            }
                            }
                            finally
                            {
                                // Runs after a normal loop too. By then both references are null,
                                // so nothing is closed twice.
                                if (rptCurrentPayment != null) { rptCurrentPayment.Close(); rptCurrentPayment.Dispose(); }
                                if (rptCurrent != null) { rptCurrent.Close(); rptCurrent.Dispose(); }
                            }
                            Splash.Hide();
                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex2)
                {
                    // The splash is hidden here as well, because an exception skips the Hide call
                    // after the loop.
                    Splash.Hide();
                    MessageBox.Show(string.Format("DownloadPDFbarButtonItem_ItemClick: {0}", ex2.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
                finally
                {
                    CLS_Proyectos.VerifySelectProject(ProjectId);
                    this.Cursor = Cursors.Default;
                    this.bEnableEvents = true;
                }
            }
        }

        #endregion

        /// <summary>
        /// Opens the UUID search form as a modal dialog set to the AuditaNET satellite and disposes
        /// it when it closes.
        /// </summary>
        private void SearchByUUIDbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (var xANC730010 = new xANC730010())
            {
                xANC730010.CurrentSatellite = xANC730010.SatelliteType.AuditaNET;
                xANC730010.ShowDialog();
            }
        }

        /// <summary>
        /// Starts an Excel export on a CallBack worker thread after checking, in order, that both
        /// period dates are set, that TempGridCheckMarkSelection2 has at least one checked entry,
        /// and that FormIsValid passes. Output goes to a subfolder named after the company RFC
        /// inside the chosen folder, and the subfolder is created when missing. When
        /// ByUUIDcheckEdit is checked, it exports by UUID. Otherwise an empty document type exports
        /// every type, and a set type exports only that type.
        /// </summary>
        private void ExportRsbFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    if (FirstDate.EditValue == null || LastDate.EditValue == null)
                    {
                        MessageBox.Show("Debe seleccionar un periodo valido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    if (!(TempGridCheckMarkSelection2.SelectedCount > 0))
                    {
                        MessageBox.Show(string.Format("Es necesario tener al menos una columna seleccionada"), "Información");
                        return;
                    }
                    if (this.FormIsValid())
                    {
                        CLS_CompaniaBAL oDataService = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo oBusinessEntityInfo = new CLS_CompaniaInfo();
                        oBusinessEntityInfo = oDataService.GetCompaniaInfo();
                        string RFC = oBusinessEntityInfo.Rfc;
                            FolderBrowserDialog folder = new FolderBrowserDialog();
                            folder.ShowDialog();
                            // Path.Combine with an empty folder returns just the RFC, so
                            // FinalFileName is never blank for a non-empty RFC. The SelectedPath
                            // check is what stops a cancelled dialog.
                            string FinalFileName = Path.Combine(folder.SelectedPath, RFC);
                            if (!string.IsNullOrWhiteSpace(folder.SelectedPath) && !string.IsNullOrWhiteSpace(FinalFileName))
                            {
                                // Dates and filters are copied into locals on the UI thread before
                                // the worker lambdas capture them.
                                DateTime _F_Inicial = FirstDate.DateTime;
                                DateTime _F_Final = LastDate.DateTime;
                                string origen = OrigenbuttonEdit.Text;
                                string tipoDocumento = TipoDocumentobuttonEdit.Text;
                                string RFCEmisor = RFCEmisortextEdit.Text;
                                string RFCReceptor = RFCReceptortextEdit.Text;
                                if (!Directory.Exists(FinalFileName)) {
                                    try { Directory.CreateDirectory(FinalFileName); }
                                    catch (Exception exo) { throw exo; }
                                }
                                if (ByUUIDcheckEdit.Checked)
                                {
                                    CallBack.RunMethod(new Thread(new ThreadStart(() => ExportToExcelByFileAndUUID(FinalFileName, false, false, 0))));
                                }
                                else
                                {
                                    if (string.IsNullOrWhiteSpace(tipoDocumento))
                                        CallBack.RunMethod(new Thread(new ThreadStart(() => exportTodosTiposComprobantesByFile(FinalFileName, _F_Inicial, _F_Final, origen, RFCEmisor, RFCReceptor, RFC))));
                                    else
                                        CallBack.RunMethod(new Thread(new ThreadStart(() => ExportToExcelByFile(FinalFileName, _F_Inicial, _F_Final, origen, tipoDocumento, RFCEmisor, RFCReceptor, RFC, false, false, 0))));
                                }
                            }
                    }
                }
                catch (Exception ex)
                {
                    // The catch resets the status message, cursor and bEnableEvents, because a
                    // failure here means no worker thread was started to do so.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.SetProgramMessage("");
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }
    }
}
