/*
 * Event handlers for a ribbon form that shows records in a grid and acts on the rows checked in
 * it. The Prev and Next buttons move the current date by one day and start LoadInfoPN on a worker
 * thread through CallBack. LoadInfoPN never touches controls directly: it reports each step as a
 * named StepCustom event for the form to handle. The toolbar handlers open a row's XML, run a
 * report, save XML or PDF files to a chosen folder, or start an Excel export. They share
 * bEnableEvents as a guard against re-entry. The report and PDF paths store a QR code per record
 * under key 99 and remove it again afterwards.
 */
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using System;
using System.Collections;
using System.Data;
using System.Diagnostics.Eventing.Reader;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.EntityObjects;

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC740010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Runs on the worker thread started by the paging buttons. It sends steps in a fixed
        /// order: clear the grid, show a wait state, start the timer, fetch, load the grid, set the
        /// page, and end the wait state. Only Fecha_inicial appears in the empty-day message, while
        /// both dates, EndFed and FhaPago go to CargaReporte. Numero_pagina is passed through
        /// untouched to the SETPAGE step. Any exception becomes an ERROR step with its message and
        /// is not rethrown. STOPTIMER and FINALLY are sent in every case.
        /// </summary>
        void LoadInfoPN(DateTime Fecha_inicial, DateTime fecha_final, string EndFed, string FhaPago,string Numero_pagina)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });

                // Loading a null table first empties the grid, so the previous day's rows are not
                // left on screen while the new fetch runs.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = null
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "WAITGRID",
                    StrValue = "Obteniendo Información..."
                });

                // STARTTIMER is paired with the STOPTIMER sent in the finally block, so the timer
                // is stopped even when CargaReporte throws.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "STARTTIMER"
                });

                // The result is kept in the Datos field as well as being sent to the grid, so the
                // form can still reach the last loaded table after this method ends.
                Datos = CargaReporte(Fecha_inicial, fecha_final, EndFed, FhaPago);

                // The non-empty branch does nothing on purpose: the table is loaded further down
                // in both cases. Only a null result or a result with zero rows adds a message
                // naming the day.
                if (Datos != null && Datos.Rows.Count > 0)
                {
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "MSSGBX",
                        StrValue = string.Format("El dia {0} no contiene información",
                            Fecha_inicial.ToShortDateString())
                    });
                }

                // The day is recorded even when it had no rows, so the next Prev or Next click
                // steps from it. Because this runs after the fetch, a CargaReporte exception
                // leaves the previous value unchanged.
                glob_FechaActual = Fecha_inicial;

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOADGRID",
                    TableValue = Datos
                });

                // Numero_pagina is already a string. ToString returns it as is, and a null
                // argument would throw here and be reported as an ERROR step.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SETPAGE",
                    StrValue=Numero_pagina.ToString()
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "NOWAITGRID"
                });
            }
            catch (Exception e1)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    StrValue = e1.Message
                });
            }
            finally
            {
                // Both closing steps sit in finally, so the form always receives FINALLY last,
                // whether loading succeeded, found nothing or failed.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "STOPTIMER"
                });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINALLY"
                });
            }
        }

        /// <summary>
        /// Shows the elapsed time of the stopwatch sTpW on the splash screen as hh:mm:ss. For
        /// example, 3,725,000 ms gives 1 h 2 min 5 s, which is shown as 01:02:05.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            // The millisecond count is cast to int, which holds up to about 24.8 days.
            // TimeSpan.Hours ranges from 0 to 23, so whole days are not shown.
            TimeSpan ts = new TimeSpan(0, 0, 0, 0, (int)sTpW.ElapsedMilliseconds);

            // Each part is left-padded to two digits only when it has a single digit, so 7 becomes
            // "07" and 12 stays "12".
            string hours = ts.Hours.ToString().Length < 2 ? string.Format("0{0}", ts.Hours.ToString()) : ts.Hours.ToString();
            string minutes = ts.Minutes.ToString().Length < 2 ? string.Format("0{0}", ts.Minutes.ToString()) : ts.Minutes.ToString();
            string seconds = ts.Seconds.ToString().Length < 2 ? string.Format("0{0}", ts.Seconds.ToString()) : ts.Seconds.ToString();

            Splash.SetDescription(string.Format("Tiempo transcurrido: {0}:{1}:{2} -Consultando...", hours, minutes,
                seconds));

            // DoEvents lets the form process pending messages and repaint the splash text while
            // the tick handler runs on the UI thread.
            Application.DoEvents();
        }

        /// <summary>
        /// Loads the previous day as the previous page. The button has no effect while a background
        /// load is still alive, and it stops at page 1.
        /// </summary>
        private void PrevsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                // A second load is not started while one is running. ThreadToRun is null before
                // the first run, which also allows a load.
                if (CallBack.ThreadToRun == null || !CallBack.ThreadToRun.IsAlive)
                {
                    // Convert.ToInt32 throws on non-numeric page text; the catch below shows that
                    // as a message box. From page 3, for example, the button loads page 2 for
                    // glob_FechaActual minus one day.
                    if (Convert.ToInt32(PagetextEdit.Text) > 1)
                    {
                        int page = Convert.ToInt32(PagetextEdit.Text) - 1;
                        DateTime _lFirstDate = Glob_F_Inicial;
                        DateTime _lLastDate = Glob_F_Final;
                        
                        // Paging moves by exactly one day from the last loaded day, so page
                        // numbers and days move in step.
                        DateTime   fBusqueda = glob_FechaActual.AddDays(-1);
                        string _EntFed = EntFedbuttonEdit.Text;

                        // The date and the entity text are copied into locals before the thread
                        // starts, so the worker does not read controls from another thread. The
                        // fourth argument is passed as "1".
                        CallBack.RunMethod(new Thread(delegate () { LoadInfoPN(fBusqueda, fBusqueda, _EntFed, "1", page.ToString()); }));
                    }

                }
            }
            catch (Exception except)
            {
                MessageBox.Show(string.Format("PrevsimpleButton_Click: {0}", except.Message));
            }
        }

        /// <summary>
        /// Loads the next day as the next page. It refuses when a load is still running or when the
        /// current page equals the total.
        /// </summary>
        private void NextsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (CallBack.ThreadToRun == null || !CallBack.ThreadToRun.IsAlive)
                {
                    if (Convert.ToInt32(PagetextEdit.Text) > 0)
                    {
                        int page_number = Convert.ToInt32(PagetextEdit.Text);
                        int total_pages = Convert.ToInt32(TotalTextEdit.Text);

                        // An exact match with TotalTextEdit ends paging. For example, on page 5 of
                        // 5 the user gets the limit message and nothing is loaded.
                        if (page_number == total_pages)
                        {
                            MessageBox.Show("Límite de páginas alcanzado.", "Información",
                                       MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            return;
                        }
                        DateTime _lFirstDate = Glob_F_Inicial;
                        DateTime _lLastDate = Glob_F_Final;

                        int page = Convert.ToInt32(PagetextEdit.Text)+1;

                        // As in the Prev handler, the date moves one day from glob_FechaActual and
                        // the page number rises by one, so page 5 loads the day after page 4.
                        DateTime fBusqueda = glob_FechaActual.AddDays(1);
                        string _EntFed = EntFedbuttonEdit.Text;
                        CallBack.RunMethod(new Thread(delegate () { LoadInfoPN(fBusqueda, fBusqueda, _EntFed, "1", page.ToString()); }));
                    }
                }
            }
            catch (Exception except)
            {
                MessageBox.Show(string.Format("NextsimpleButton_Click: {0}", except.Message));
            }
        }

        /// <summary>
        /// Opens the help lookup for document type. bEnableEvents is cleared for the duration so
        /// nested events do not open it again, and finally restores the flag even when CargaAyuda
        /// throws.
        /// </summary>
        private void TipoDocumentobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    CargaAyuda(sender, "AYUDA-TipoComprobante");
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Opens the record of the first checked grid row in the detail dialog. The other checked
        /// rows are ignored, and the checked selection is cleared afterwards in every case.
        /// </summary>
        private void ViewXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo gMaestraInfo = null;

                        DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);

                        // The lookup only happens when gridView1 has an "ID" column. Without one
                        // the handler does nothing apart from clearing the selection.
                        GridColumn TmpGridClmn = gridView1.Columns["ID"];

                        if (TmpGridClmn != null)
                        {
                            CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                            gMaestraInfo =
                                gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["ID"]));

                            // A uuid longer than 36 characters makes the XML be fetched separately
                            // by uuid. Otherwise the XML returned by GetEntityObjects is used as
                            // it is.
                            if (gMaestraInfo.uuid.Length > 36)
                            {
                                gMaestraInfo.XML = gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                            }

                            if (gMaestraInfo != null)
                            {
                                // ShowDialog blocks until the dialog closes, and using disposes
                                // the form afterwards.
                                using (AuditaNET.Forms.xANV100010 Frm = new AuditaNET.Forms.xANV100010())
                                {
                                    Frm.gMaestraInfo = gMaestraInfo;
                                    Frm.ShowDialog();
                                }

                            }
                        }
                    }

                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Runs one report for all checked rows. The report is chosen from the Origen of the first
        /// checked row, and the IDs of every checked row go into a single parameter. A temporary QR
        /// code is stored for the first row only.
        /// </summary>
        private void ViewRPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection!=null)
                    {
                            if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                            CLS_ReportInfo ReportInfo;
                            CLS_gMaestraInfo gMaestraInfo = null;
                            
                            DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0);
                            CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                            gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["ID"]));

                            // The trimmed Origen is compared with the literal by exact,
                            // case-sensitive match. Any other value, including different casing,
                            // selects the general report.
                            if (String.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                ReportInfo = ReportBAL.GetReport("GetRecibosSAT");
                            else
                                ReportInfo = ReportBAL.GetReport("GetComprobantesSAT");

                            // A missing report definition is turned into an exception, so it
                            // reaches the user through the message box in the catch below.
                            if (ReportInfo == null)
                                throw new Exception("No se ha encontrado el reporte.");

                            ArrayList parameterValues = new ArrayList();
                            string parameterIds = string.Empty;
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                DataRowView rowi = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);

                                // IDs are joined with commas in selection order. For example, rows
                                // 12, 15 and 20 give "12,15,20" as the one parameter value.
                                parameterIds = string.IsNullOrEmpty(parameterIds)
                                    ? rowi["ID"].ToString()
                                    : string.Format("{0},{1}", parameterIds, rowi["ID"].ToString());
                            }
                            parameterValues.Add(parameterIds);

                            CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                            CLS_gComprobanteInfo gComprobanteInfo = new CLS_gComprobanteInfo();
                            CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();

                            gComprobanteInfo = gComprobanteSAT_BAL.GetEntityObject(gMaestraInfo.ID);

                            // The QR code is built only when a matching record exists.
                            // DeleteQRCode in the finally block runs in either case, with the same
                            // key 99 and ID.
                            if (gComprobanteInfo != null)
                            {
                                QRCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total,
                                    gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD,
                                    gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);
                            }

                            try
                            {
                                // The trailing 0 is passed to PerformReport unchanged. The QR row
                                // is used during this call and removed as soon as it returns or
                                // throws.
                                new CLS_Report().PerformReport(ReportInfo.Id, parameterValues, 0);
                            }
                            finally
                            {
                                // The QR code stored for the report is removed once the report has
                                // run or failed.
                                QRCodeBAL.DeleteQRCode(99, gMaestraInfo.ID);
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Saves the XML of every checked row as &lt;uuid&gt;.xml in a folder the user picks. Each
        /// save is logged, and one message is shown at the end.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog D = new FolderBrowserDialog();
                        D.ShowDialog();

                        // Cancelling the folder dialog leaves SelectedPath empty, so nothing is
                        // written and no message is shown.
                        if (!string.IsNullOrEmpty(D.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = null;

                                DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();
                                gMaestraInfo = gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["ID"]));

                                // The same rule as in the viewer applies: a uuid longer than 36
                                // characters gets its XML by a separate lookup on the uuid.
                                if (gMaestraInfo.uuid.Length > 36)
                                {
                                    gMaestraInfo.XML = gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                                }


                                if (gMaestraInfo != null)
                                {
                                    string myString = gMaestraInfo.XML.Trim();
                                    // Whitespace between a closing bracket and the next opening
                                    // bracket is removed. For example, "<a>\n  <b>" becomes
                                    // "<a><b>", while text inside elements stays untouched.
                                    myString = Regex.Replace(myString, @">\s+<", @"><");


                                    // The file is named by uuid, so saving a record again
                                    // overwrites its earlier file. The log entry below uses
                                    // Serie-Folio as the name instead.
                                    StreamWriter s = new StreamWriter(Path.Combine(D.SelectedPath,
                                        string.Format("{0}.xml", gMaestraInfo.uuid)));

                                    s.Write(myString);
                                    s.Close();

                                    CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML",
                                        string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0,
                                        "Descarga OK", gMaestraInfo.Origen, "");
                                }
                            }

                            MessageBox.Show("Archivos descargados.", "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Saves a PDF for every checked row in a folder the user picks. A row whose IdPDF is above
        /// zero gets its stored attachment written out. Any other row is exported from one of two
        /// report templates, chosen by Origen. Both templates are loaded once and reused for all
        /// rows.
        /// </summary>
        private void DownloadPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog D = new FolderBrowserDialog();
                        D.ShowDialog();

                        if (!string.IsNullOrEmpty(D.SelectedPath))
                        {
                            // The splash shows progress for the loop. It is hidden after the loop
                            // on success, and in the catch on failure.
                            Splash.Show("Espere un momento", "Exportando PDF");

                            string report_pathComprobante;
                            string report_pathRecibos;
                            CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                            CLS_ReportInfo ReportInfoComprobante = ReportBAL.GetReport(ReportNamegComprobante);
                            CLS_ReportInfo ReportInfoRecibo = ReportBAL.GetReport(ReportNamegRecibos);

                            // Both template paths are looked up under the RPT folder next to the
                            // application, by report Id. A report missing from the definitions
                            // makes ReportInfo null, and the resulting exception is shown by the
                            // catch.
                            report_pathRecibos = ReportBAL.GetRPTFilePath(
                                Path.Combine(Application.StartupPath, "RPT"), ReportInfoRecibo.Id);
                            report_pathComprobante = ReportBAL.GetRPTFilePath(
                                Path.Combine(Application.StartupPath, "RPT"), ReportInfoComprobante.Id);

                            ReportDocument reportRecibo = CLS_Report.LoadRPT(report_pathRecibos, null);
                            ReportDocument reportComprobante = CLS_Report.LoadRPT(report_pathComprobante, null);
                            try
                            {

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // The progress text is one-based. For example, the first of three
                                // rows shows "1 de 3".
                                Splash.SetDescription(string.Format("{0} de {1}", i + 1,
                                    TempGridCheckMarkSelection.SelectedCount));

                                DataRowView row = (DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i);
                                CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

                                Splash.SetDescription(string.Format("{0} de {1}", i + 1,
                                    TempGridCheckMarkSelection.SelectedCount));
                                CLS_gMaestraInfo gMaestraInfo =
                                    gMaestraBAL.GetEntityObjects(Convert.ToInt32(row["ID"]));

                                string fileName = string.Format("{0}.PDF", gMaestraInfo.uuid);
                                string filePDF = Path.Combine(D.SelectedPath, fileName);

                                CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                                CLS_gComproanteSAT_BAL gComprobanteSAT_BAL = new CLS_gComproanteSAT_BAL();

                                CLS_gComprobanteInfo gComprobanteInfo =
                                    gComprobanteSAT_BAL.GetEntityObject(gMaestraInfo.ID);

                                // The QR code is stored before either branch runs, so a template
                                // export can read it. It is only built when a matching record
                                // exists.
                                if (gComprobanteInfo != null)
                                    QRCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total,
                                        gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD,
                                        gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid,2);

                                if (gMaestraInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo file_attach_info = new CLS_FileAttachInfo();
                                    CLS_FileAttach fileAttach = new CLS_FileAttach();

                                    file_attach_info = fileAttach.GetFileAttach(gMaestraInfo.IdPDF, true);

                                    // An attachment that is not found, or that has Id 0, produces
                                    // no file and no log entry, and the loop moves on to the next
                                    // row.
                                    if (file_attach_info != null && file_attach_info.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(filePDF,
                                            file_attach_info.FileData);

                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF",
                                            string.Format("{0}-{1}.PDF", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0,
                                            "Descarga OK", gMaestraInfo.TipoComprobante, "");
                                    }
                                }
                                else
                                {
                                    ReportDocument reportToChoose = null;

                                    if (String.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        reportToChoose = reportRecibo;
                                    else
                                        reportToChoose = reportComprobante;

                                    // The template is given only this row's ID, so each exported
                                    // PDF contains a single record, unlike the combined report
                                    // handler above.
                                    reportToChoose.SetParameterValue("@gMaestraIds", gMaestraInfo.ID.ToString());
                                    reportToChoose.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, filePDF);
                                }

                                // The per-row QR code is deleted after the row's file has been
                                // written, before the next row stores its own under the same key
                                // 99.
                                QRCodeBAL.DeleteQRCode(99, gMaestraInfo.ID);
                            }

                            }
                            finally
                            {
                                // The templates are closed after all rows are done or a row fails,
                                // because every row reuses them.
                                reportRecibo.Close();
                                reportRecibo.Dispose();
                                reportRecibo = null;

                                reportComprobante.Close();
                                reportComprobante.Dispose();
                                reportComprobante = null;
                            }

                            Splash.Hide();
                            MessageBox.Show("Archivos descargados.", "Información",
                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception exception)
                {
                    Splash.Hide();
                    MessageBox.Show(string.Format("DownloadPDFbarButtonItem_ItemClick: {0}", exception.Message),
                       "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Opens the UUID search dialog set to the AuditaNET satellite type, and disposes it when
        /// the dialog closes.
        /// </summary>
        private void SearchByUUIDbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (AuditaNET.Forms.Talvatec.xANC730010 Frm = new AuditaNET.Forms.Talvatec.xANC730010())
            {
                Frm.CurrentSatellite = AuditaNET.Forms.Talvatec.xANC730010.SatelliteType.AuditaNET;

                Frm.ShowDialog();
            }
        }

        /// <summary>
        /// Starts an Excel export of payroll receipts for the selected period on a worker thread.
        /// It requires both dates, a valid form and a chosen folder. Files go into a subfolder
        /// named after the company RFC, which is created if it does not exist. This handler only
        /// reads bEnableEvents. The catch resets the flag and the cursor and clears the program
        /// message.
        /// </summary>
        private void ExportRsbFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    if (FirstDate.EditValue== null || LastDate.EditValue== null)
                    {
                        MessageBox.Show("Debe seleccionar un periodo valido.", "Información",
                                                       MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        return;
                    }

                    if (FormIsValid())
                    {
                        CLS_CompaniaBAL get = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo info = new CLS_CompaniaInfo();

                        info = get.GetCompaniaInfo();

                        string RFC = info.Rfc;
                        FolderBrowserDialog D = new FolderBrowserDialog();
                        D.ShowDialog();
                        string FinalFileName = String.Format("ReciboDeNominas");

                        if (!String.IsNullOrWhiteSpace(D.SelectedPath))
                        {
                            DateTime _F_Inicial = FirstDate.DateTime;
                            DateTime  _F_Final  = LastDate.DateTime;

                            string _EntFed = EntFedbuttonEdit.Text;
                            // An empty entity field is passed on as empty. Only a non-empty value
                            // goes through getEntFed first.
                            if (!string.IsNullOrEmpty(_EntFed))
                            {
                                _EntFed = getEntFed(_EntFed);
                            }

                            string DirectoryName = Path.Combine(D.SelectedPath, info.Rfc);
                            if (!Directory.Exists(DirectoryName))
                            {
                                try
                                {
                                    Directory.CreateDirectory(DirectoryName);
                                }
                                catch (Exception ee)
                                {
                                    throw ee;
                                }
                            }

                             // Formatting as yyyy-MM-dd and parsing back drops the time of day, so
                             // a value at 15:30 becomes midnight of the same day. The remaining
                             // entries fix the origin and document type and leave both RFC filters
                             // empty.
                             Hashtable Parameters = new Hashtable
                            {

                                {"@FECHA_I", Convert.ToDateTime(_F_Inicial.ToString("yyyy-MM-dd")) },

                                {"@FECHA_F", Convert.ToDateTime(_F_Final.ToString("yyyy-MM-dd")) },

                                 {"@ORIGEN",  "ReciboDeNomina"},

                                { "@TDocumento", "Egreso" },
                                { "@RFCEmisor",  "" },
                                { "@RFCReceptor", "" }
                    };

                            // ParameterNameStartDate and ParameterNameEndDate name the keys in
                            // Parameters that hold the period. Both must match the keys in the
                            // table above.
                            CLS_ConfigExportExcel ConfigExportToExcel = new CLS_ConfigExportExcel()
                            {
                                DirectoryName = DirectoryName,
                                FileName = FinalFileName,
                                ParameterNameStartDate = "@FECHA_I",
                                ParameterNameEndDate = "@FECHA_F",
                                Parameters = Parameters,
                                RFCCompany = info.Rfc,
                                TextFilter = "ReciboDeNomina-Egreso"


                            };

                            // The export receives the untruncated dates and the converted entity
                            // value as well as the config. It runs through CallBack on its own
                            // thread, so this handler returns at once.
                            CallBack.RunMethod(new Thread(() => ExportToExcelByFile(FinalFileName,
                                                                                          _F_Inicial,
                                                                                          _F_Final,
                                                                                          _EntFed,
                                                                                          "1",
                                                                                          RFC,
                                                                                          ConfigExportToExcel,false, false, 0)));
                        }
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    SetProgramMessage("");

                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        public void ExportCNew()
        {
        }

        /// <summary>
        /// Maps a month number to its Spanish name, for example 1 to "Enero" and 12 to "Diciembre".
        /// Any value outside 1 to 12, such as 0 or 13, returns null, so callers must handle a null
        /// name.
        /// </summary>
        private string GetMonthName(int MonthNum)
        {
            switch (MonthNum)
            {
                case 1:
                    return "Enero";

                case 2:
                    return "Febrero";

                case 3:
                    return "Marzo";

                case 4:
                    return "Abril";

                case 5:
                    return "Mayo";

                case 6:
                    return "Junio";

                case 7:
                    return "Julio";

                case 8:
                    return "Agosto";

                case 9:
                    return "Septiembre";

                case 10:
                    return "Octubre";

                case 11:
                    return "Noviembre";

                case 12:
                    return "Diciembre";

                default:
                    return null;
            }
        }
    }
}
