/*
 * Handles the ribbon and paging commands of a form whose grid lists fiscal documents, each row
 * carrying an "ID" that m_gMaestraBAL.GetEntityObjects resolves into a CLS_gMaestraInfo record.
 * Most commands work on the rows checked in TempGridCheckMarkSelection: writing their XML or a
 * report PDF to a chosen folder, opening grouping or year-change dialogs, marking them cancelled,
 * or checking their status with the SAT. Long-running handlers are guarded by the shared
 * bEnableEvents flag and show progress through splashScreenManager1. The in-memory lists
 * m_gMaestraList and m_gMaestraListAux feed the grid, and some handlers update or refilter them
 * instead of searching again. Excel export and paging are gated by the callback2 and callback
 * background runners.
 */
#region Using

using DevExpress.XtraPivotGrid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;

#endregion

namespace AuditaNET.Forms
{
    public partial class xANC110014 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Writes the stored XML of every checked row to "&lt;uuid&gt;.xml" in a folder the user
        /// picks, logs each download, and reports the failure once the loop has finished.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // bEnableEvents works as a re-entrancy guard. It is turned off here, and the finally
            // block's toggle turns it back on, so a second click while this runs does nothing.
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                // The dialog is created outside the try so the finally block can still read
                // SelectedPath after an error or a cancelled dialog.
                FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();

                try
                {
                    string strErrorMessage = "";
                    ConnectionChange(true);

                    // With nothing checked, no dialog is shown and the handler just resizes the
                    // columns.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        folderBrowserDialog.ShowDialog();

                        // A cancelled folder dialog leaves SelectedPath empty, so nothing is
                        // fetched or written.
                        if (!string.IsNullOrEmpty(folderBrowserDialog.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));

                                if (gMaestraInfo != null)
                                {
                                    try
                                    {
                                        if (IsSplashVisible && !splashScreenManager1.IsSplashFormVisible)
                                        {
                                            splashScreenManager1.ShowWaitForm();
                                        }

                                        // The XML is loaded separately from the entity. An empty
                                        // or null result makes the Trim call below throw, which is
                                        // caught per row and recorded as a missing-XML message.
                                        gMaestraInfo.XML = m_gMaestraBAL.GetXML(gMaestraInfo.ID);

                                        if (IsSplashVisible && !string.IsNullOrEmpty(gMaestraInfo.XML))
                                        {
                                            splashScreenManager1.SetWaitFormCaption(string.Format("Exportando [{0} de {1}]", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                        }

                                        if (IsSplashVisible && !string.IsNullOrEmpty(gMaestraInfo.XML))
                                        {
                                            splashScreenManager1.SetWaitFormDescription(string.Format("Exportando [{0}] ...", gMaestraInfo.uuid));
                                        }

                                        XmlDocument xmlDocument = new XmlDocument();
                                        string strXML = gMaestraInfo.XML.Trim();

                                        // Drops whitespace that lies only between tags, for
                                        // example ">\n    <" becomes "><", so the file is written
                                        // without the indentation between elements. Text inside
                                        // elements is kept.
                                        strXML = Regex.Replace(strXML, @">\s+<", "><", RegexOptions.None);

                                        // The file name comes from the record's uuid, so two
                                        // records with the same uuid write to the same file and
                                        // the later one overwrites the earlier.
                                        using (StreamWriter wr = new StreamWriter(Path.Combine(folderBrowserDialog.SelectedPath, string.Format("{0}.xml", gMaestraInfo.uuid))))
                                        {
                                            wr.Write(strXML);
                                        }

                                        //Guarda en bitacora
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                    catch (Exception ex)
                                    {
                                        // Each failing row overwrites this message, so only the
                                        // last failure is reported after the loop. The rows
                                        // processed before it stay written and logged.
                                        strErrorMessage = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", gMaestraInfo.uuid, ex.Message);
                                    }
                                }
                            }

                            // The error is raised only after every checked row has been tried, and
                            // it reaches the user through the outer catch.
                            if (!string.IsNullOrEmpty(strErrorMessage))
                                throw new Exception(strErrorMessage);
                        }
                    }

                    resizeColumn();
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message);
                }
                finally
                {
                    // The finally block runs on success and on error alike. It closes the wait
                    // form, restores the guard flag and cursor, clears the checks, and calls
                    // ConnectionChange(false) to pair with the ConnectionChange(true) made at the
                    // start.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    // The success message depends only on whether the chosen folder holds any file
                    // at all, so files already in the folder also trigger it.
                    if (!string.IsNullOrEmpty(folderBrowserDialog.SelectedPath) && Directory.GetFiles(folderBrowserDialog.SelectedPath).Count() > 0)
                    {
                        MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    bEnableEvents = !bEnableEvents;
                    this.Cursor = Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                    ConnectionChange(false);
                }
            }
        }

        /// <summary>
        /// Exports every checked row as a PDF through a Crystal Reports template, named
        /// "&lt;Serie&gt;&lt;Folio&gt;.pdf" in a folder the user picks, and logs each export.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // The guard is set to false here, and the toggle in the finally block brings it
                // back to true.
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;

                try
                {
                    CLS_ReportBAL l_objBAL = new CLS_ReportBAL();
                    CLS_Report l_objGenericReport = new CLS_Report();
                    ConnectionChange(false);
                    CLS_ReportInfo l_objReportInfo;
                    string errorMessage = "";

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();

                        folderBrowserDialog.ShowDialog();

                        if (!string.IsNullOrEmpty(folderBrowserDialog.SelectedPath))
                        {
                            // The wait form is opened once for the whole batch, and its
                            // description is then updated for each row.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription(string.Format("..."));
                            }

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i + 1).ToString(), TempGridCheckMarkSelection.SelectedCount.ToString()));
                                string fileName;
                                CLS_gMaestraInfo gMaestraInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));

                                if (gMaestraInfo != null)
                                {
                                    string reportFormula = "";

                                    // Rows whose Origen is "Recibos de Nómina" use the
                                    // "GetRecibosSAT" report. All other rows use
                                    // "GetComprobantesSAT". Both take the record ID through the
                                    // "@gMaestraIds" parameter.
                                    if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                        l_objReportInfo = l_objBAL.GetReport("GetRecibosSAT");
                                        reportFormula = "@gMaestraIds";
                                    }
                                    else
                                    {
                                        l_objReportInfo = l_objBAL.GetReport("GetComprobantesSAT");
                                        reportFormula = "@gMaestraIds";
                                    }

                                    if (l_objReportInfo == null)
                                    {
                                        // A missing report definition throws out of the loop
                                        // entirely. The outer catch then shows it, and the rows
                                        // after it are not processed.
                                        throw new Exception("No se ha encontrado el reporte.");
                                    }

                                    CrystalDecisions.CrystalReports.Engine.ReportDocument l_objReportDocument = null;
                                    try
                                    {
                                        Hashtable l_objFilters = new Hashtable();
                                        l_objFilters.Add(reportFormula, gMaestraInfo.ID.ToString());

                                        // The RPT folder under the application's startup path is
                                        // created before GetRPTFilePath, which is given that
                                        // folder and the report Id to locate the template file.
                                        if (!Directory.Exists(string.Format(@"{0}\RPT\", Application.StartupPath)))
                                        {
                                            Directory.CreateDirectory(string.Format(@"{0}\RPT\", Application.StartupPath));
                                        }

                                        l_objReportDocument = CLS_Report.LoadRPT(
                                            l_objBAL.GetRPTFilePath(
                                                string.Format(@"{0}\RPT\", Application.StartupPath),
                                                l_objReportInfo.Id),
                                            l_objFilters,
                                            LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

                                        // The file name is Serie and Folio joined with no
                                        // separator. For example, Serie "A" and Folio "123"
                                        // produce "A123.pdf".
                                        fileName = string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio);
                                        CrystalDecisions.Shared.DiskFileDestinationOptions l_objDiskDestinationOptions = new CrystalDecisions.Shared.DiskFileDestinationOptions();
                                        l_objDiskDestinationOptions.DiskFileName = string.Format(@"{0}\{1}", folderBrowserDialog.SelectedPath, fileName);
                                        l_objReportDocument.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile;
                                        l_objReportDocument.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows;
                                        l_objReportDocument.ExportOptions.ExportFormatOptions = new CrystalDecisions.Shared.PdfRtfWordFormatOptions();
                                        // PortableDocFormat is the format set last, so it is the
                                        // one in effect when Export runs.
                                        l_objReportDocument.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat;
                                        l_objReportDocument.ExportOptions.DestinationOptions = l_objDiskDestinationOptions;
                                        l_objReportDocument.Export();
                                        l_objDiskDestinationOptions = null;

                                        //Guarda en bitacora
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de PDF", string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                    catch (Exception ex)
                                    {
                                        // As in the XML export, a later failure replaces the
                                        // message of an earlier one, and exporting continues with
                                        // the next row.
                                        errorMessage = string.Format("La factura con UUID [{0}] no pudo exportarse.\n {1}", gMaestraInfo.uuid, ex.Message);
                                    }
                                    finally
                                    {
                                        // The report document is closed and disposed after every
                                        // export, failed or not, releasing it before the next
                                        // invoice loads.
                                        if (l_objReportDocument != null)
                                        {
                                            l_objReportDocument.Close();
                                            l_objReportDocument.Dispose();
                                        }
                                    }
                                }
                            }

                            // The wait form is closed before an error is thrown or the success
                            // message is shown, so the message box is not left behind it.
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            if (!string.IsNullOrEmpty(errorMessage))
                            {
                                throw new Exception(errorMessage);
                            }

                            // Success is reported, and the checks are cleared, only when no row
                            // failed. After an error the selection stays, so the same rows can be
                            // retried.
                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            TempGridCheckMarkSelection.ClearSelection();
                        }
                    }

                    resizeColumn();
                }
                catch (Exception exception)
                {
                    // The catch also shows the stack trace along with the message.
                    MessageBox.Show(exception.Message + "\n" + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = !bEnableEvents;
                    this.Cursor = Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Expands every group in the grid view.
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Collapses every group in the grid view.
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Shows or hides the grid's auto-filter row on each click.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        /// <summary>
        /// Starts the Excel export on a background thread after checking that the date span covers
        /// at most three calendar months. Nothing happens while a previous export thread is still
        /// alive.
        /// </summary>
        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (callback2.ThreadToRun == null || !callback2.ThreadToRun.IsAlive)
                {
                    // The filter values are read from the controls here, on the UI thread, and
                    // captured by the delegate below, so the worker thread does not read the
                    // controls itself.
                    string fechainicial = AnioSpinEdit.DateTime.ToString("yyyy/MM/dd");
                    string fechafinal = MonthComboBoxEdit.DateTime.ToString("yyyy/MM/dd");

                    string Origen = !string.IsNullOrEmpty(OrigencheckedComboBoxEdit.Text) ? OrigencheckedComboBoxEdit.Text : string.Empty;

                    string RfcEmisor = RFCEMISORtextEdit.Text.ToString();
                    string RFCReceptor = RFCRECEPTORtextEdit.Text.ToString();
                    string FolioFiscal = FOLIOFISCALtextEdit.Text.ToString();

                    // Counts the calendar months the span touches, with both ends included.
                    // DateDiff by month ignores the day, so Jan 31 to Mar 1 gives 2 + 1 = 3, which
                    // is accepted, while Jan 1 to Apr 1 gives 3 + 1 = 4, which is rejected. Only
                    // the upper limit is checked.
                    int Range = Convert.ToInt32
                        (DateAndTime.DateDiff(DateInterval.Month, AnioSpinEdit.DateTime, MonthComboBoxEdit.DateTime, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1);
                    if (Range > 3)
                    {
                        MessageBox.Show(string.Format("Solo se permite rango de 3 meses entre fecha inicio:{0}  y fecha final:{1}", fechainicial, fechafinal),
                            "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    // An empty FileName, for example after the save dialog is cancelled, aborts
                    // the export before any controls are disabled.
                    FileName = GetFileName();
                    if (!string.IsNullOrEmpty(FileName))
                    {
                        // ControlsFalse runs before the thread starts. DataExcel then runs on a
                        // new thread through callback2.RunMethod.
                        ControlsFalse();
                        callback2.RunMethod(new Thread(delegate ()
                        {
                            DataExcel(fechainicial, fechafinal, Origen, RfcEmisor, RFCReceptor, FolioFiscal);
                        }));
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Opens the grid's print preview and resizes the columns afterwards.
            ImportGrid1View.ShowPrintPreview();
            resizeColumn();
        }
        /// <summary>
        /// Loads the entity of every checked row and passes the list to the xANC140010 dialog.
        /// After the dialog closes, whatever its result, the grid is reloaded with reloadData.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            // No null check is made here, unlike the export handlers, so the list
                            // holds exactly one entry per checked row.
                            gMaestraInfoList.Add(m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"])));
                        }

                        if (gMaestraInfoList.Count > 0)
                        {
                            using (xANC140010 l_ANC140010EF = new xANC140010())
                            {
                                l_ANC140010EF.gMaestraInfoList = gMaestraInfoList;

                                l_ANC140010EF.ShowDialog();
                            }

                            reloadData();
                        }
                    }
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = !bEnableEvents;
                    this.Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// After a Yes/No confirmation, passes the checked records, the shared BAL and the
        /// AuditaNET satellite type to the xANC150010 dialog, then reloads the grid.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        // Declining the confirmation leaves the data untouched and only resizes
                        // the columns.
                        if (MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                gMaestraInfoList.Add(m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"])));
                            }

                            if (gMaestraInfoList.Count > 0)
                            {
                                using (xANC150010 l_ANC150010EF = new xANC150010())
                                {
                                    l_ANC150010EF.gMaestraInfoList = gMaestraInfoList;
                                    l_ANC150010EF.gMaestraBal = m_gMaestraBAL;
                                    l_ANC150010EF.CurrentSatellite = xANC110012.SatelliteType.AuditaNET;
                                    l_ANC150010EF.ShowDialog();
                                }

                                reloadData();
                            }
                        }
                    }

                    resizeColumn();
                }
                catch (Exception exception)
                {
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = !bEnableEvents;
                    this.Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Shows or hides the grid's preview section on each click.
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
            }
            else
            {
                ImportGrid1View.OptionsView.ShowPreview = true;
            }
        }
        /// <summary>
        /// Marks every checked record as cancelled and not valid, saves it, logs it, and then
        /// searches again to refresh the grid.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    // Nothing is cancelled when every row is selected (IsSelectedAll). That case
                    // falls through silently, just like an empty selection.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        ConnectionChange(false);

                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));

                                if (gMaestraInfo != null)
                                {
                                    // Three fields are set together: IsValid false, Cancelado
                                    // true, and Informacion "Cancelado". Cancelado is the field
                                    // that the row styling and the hide-cancelled filter read.
                                    gMaestraInfo.IsValid = false;
                                    gMaestraInfo.Cancelado = true;
                                    gMaestraInfo.Informacion = "Cancelado";
                                    m_gMaestraBAL.Save(gMaestraInfo);
                                    //guardado en bitácora
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Cancelada OK", gMaestraInfo.Origen, "");
                                }
                            }

                            // bEnableEvents is set to true only for the PerformClick call and back
                            // to false afterwards, so the toggle in the finally block still ends
                            // at true.
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }

                    resizeColumn();
                }
                catch (Exception exception)
                {
                    // The caption reads "Infromación" here, while the other handlers use
                    // "Información".
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = !bEnableEvents;
                    this.Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Switches between showing and hiding cancelled records. When the data loaded for the
        /// current dates is still in memory, it refilters locally instead of searching again.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (IsSplashVisible && !splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.ShowWaitForm();
                }

                if (IsSplashVisible)
                {
                    splashScreenManager1.SetWaitFormDescription("Cargando información...");
                }

                // The flag and the button caption are switched first. The caption always names the
                // action the next click will perform.
                if (m_IsCancelledVisible)
                {
                    m_IsCancelledVisible = false;
                    ((DevExpress.XtraBars.BarItem)ShowCancelledbarButtonItem).Caption = "Mostrar canceladas";
                }
                else
                {
                    m_IsCancelledVisible = true;
                    ((DevExpress.XtraBars.BarItem)ShowCancelledbarButtonItem).Caption = "Ocultar canceladas";
                }

                // Filtering locally is possible only when the last search used the same start and
                // end dates as the controls now hold and m_gMaestraList is not empty. In every
                // other case the search button is clicked to load fresh data.
                if (LastDateEnd.HasValue && LastDateInit.HasValue && LastDateInit == AnioSpinEdit.DateTime && LastDateEnd == MonthComboBoxEdit.DateTime
                    && (m_gMaestraList != null && m_gMaestraList.Count > 0))
                {
                    if (m_IsCancelledVisible)
                    {
                        // m_gMaestraListAux keeps the full result set. A new list is built from it
                        // so that adding or removing items in m_gMaestraList does not change the
                        // auxiliary list. The record objects themselves are shared between the
                        // two.
                        m_gMaestraList = new List<CLS_gMaestraInfo>(m_gMaestraListAux);
                    }
                    else
                    {
                        // FindAll also returns a new list, containing only the records whose
                        // Cancelado is false.
                        m_gMaestraList = m_gMaestraListAux.FindAll(x => !x.Cancelado);

                    }
                    lsttogrid(m_gMaestraList);
                }
                else
                    SearchSimpleButton.PerformClick();
            }
            catch (Exception exception)
            {
                MessageBox.Show(exception.Message);
            }
            finally
            {
                if (IsSplashVisible && splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Paints cancelled records with a gradient from Salmon to SeaShell.
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Only data rows have handles of zero or more. Group rows and other special rows have
            // negative handles and are skipped.
            if (e.RowHandle >= 0)
            {
                if (Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }
        
        /// <summary>
        /// Checks each checked record's status with the SAT, saves the returned status and the
        /// check date, updates the in-memory lists, and then reports how many records were valid,
        /// cancelled or not found.
        /// </summary>
        private void btnValidarSat_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            CLS_gMaestraSAT_DAL gMaestraSAT_DAL = new CLS_gMaestraSAT_DAL();
            CLS_ComprobanteBAL Comp = new CLS_ComprobanteBAL();

            int FACTCanceladas = 0;
            int FACTVigentes = 0;
            int FACTNOencontradas = 0;

            // The wait form opens before the try. The early return for an empty selection still
            // passes through the finally block, which closes it.
            if (IsSplashVisible && !splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.ShowWaitForm();
            }

            if (IsSplashVisible)
            {
                splashScreenManager1.SetWaitFormDescription("Cargando información...");
            }

            try
            {
                if (TempGridCheckMarkSelection.SelectedCount == 0)
                {
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.");
                    return;
                }

                if (TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    for (int i = 0; i <= TempGridCheckMarkSelection.SelectedCount - 1; i++)
                    {
                        // The wait form is reopened if it has been closed while the loop is
                        // running.
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }

                        splashScreenManager1.SetWaitFormDescription("Validando: " + (i + 1).ToString() + " de " + TempGridCheckMarkSelection.SelectedCount.ToString());
                        // DoEvents processes pending window messages, so the progress text
                        // repaints while this loop runs on the UI thread.
                        Application.DoEvents();
                        // GetMaestraInfo is tried first. If it returns null, the record is loaded
                        // again through m_gMaestraBAL.
                        CLS_gMaestraInfo gMaestraInfo = GetMaestraInfo(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));
                        if (gMaestraInfo == null)
                            gMaestraInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));


                        //Llamo los servicios de SAT

                        string Estatus = gMaestraInfo.EstatusSAT;
                        // Records already stored as "CANCELADO" are not sent to the SAT again. Any
                        // other stored status is queried with the issuer RFC, the receiver RFC,
                        // the total as a double, and the uuid.
                        if (gMaestraInfo.EstatusSAT != "CANCELADO")
                            Estatus = Comp.EstatusAnteSAT(gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, Convert.ToDouble(gMaestraInfo.Total), gMaestraInfo.uuid);

                        // Every status other than "VIGENTE" or "CANCELADO", including an empty
                        // one, is counted as not found. For example, one record already cancelled,
                        // one answered "VIGENTE" and one answered with anything else give 1, 1 and
                        // 1.
                        if (Estatus == "VIGENTE")
                            FACTVigentes += 1;
                        else if (Estatus == "CANCELADO")
                            FACTCanceladas += 1;
                        else
                            FACTNOencontradas += 1;

                        // The returned status is stored whatever its value. FechaUltSAT holds
                        // today's date as a short date string in the current culture's format.
                        gMaestraInfo.EstatusSAT = Estatus;
                        gMaestraInfo.FechaUltSAT = DateTime.Now.ToShortDateString();

                        //Actualiza registro
                        gMaestraSAT_DAL.UpdateStatus(gMaestraInfo);

                        //Actualiza el datasource
                        UpdateGMaestraList(gMaestraInfo);
                    }

                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    MessageBox.Show("El proceso de valicación ha finalizado, se encontraron: " + Environment.NewLine +
                                    FACTVigentes.ToString() + " comprobantes vigentes en SAT." + Environment.NewLine +
                                    FACTCanceladas.ToString() + " comprobantes cancelados en SAT." + Environment.NewLine +
                                    FACTNOencontradas.ToString() + " comprobantes NO encontrados en el SAT." + Environment.NewLine +
                                    "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " + Environment.NewLine +
                                    FACTCanceladas.ToString() + " comprobantes cancelados en SAT." + Environment.NewLine +
                                    FACTCanceladas.ToString() + " comprobantes cancelados en el Sistema." + Environment.NewLine
                                            , "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    // After the summary, the checks are cleared and the grid is rebound from
                    // m_gMaestraList, which UpdateGMaestraList has already updated.
                    TempGridCheckMarkSelection.ClearSelection();
                    lsttogrid(m_gMaestraList);

                    resizeColumn();

                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            finally
            {
                if (IsSplashVisible && splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Copies EstatusSAT and FechaUltSAT onto the first record in m_gMaestraList with the same
        /// ID, and onto the matching record in m_gMaestraListAux, so the status stays current when
        /// cancelled records are later refiltered.
        /// </summary>
        public void UpdateGMaestraList(CLS_gMaestraInfo gMaestraInfo)
        {
            //Actualiza m_gMaestraList
            for (int i = 0; i < m_gMaestraList.Count; i++)
            {
                // The search stops at the first match. When no record in m_gMaestraList has this
                // ID, the auxiliary list is not updated either.
                if (m_gMaestraList[i].ID == gMaestraInfo.ID)
                {
                    m_gMaestraList[i].EstatusSAT = gMaestraInfo.EstatusSAT;
                    m_gMaestraList[i].FechaUltSAT = gMaestraInfo.FechaUltSAT;

                    // The auxiliary list entry with the same ID is updated as well.
                    CLS_gMaestraInfo auxInfo = m_gMaestraListAux != null ? m_gMaestraListAux.Find(x => x != null && x.ID == gMaestraInfo.ID) : null;
                    if (auxInfo != null)
                    {
                        auxInfo.EstatusSAT = gMaestraInfo.EstatusSAT;
                        auxInfo.FechaUltSAT = gMaestraInfo.FechaUltSAT;
                    }

                    break;
                }
            }
        }

        private void ClientPanel_Paint(object sender, PaintEventArgs e)
        {

        }
        /// <summary>
        /// Moves to the previous page, using the number shown in PagActuallabelControl. Nothing
        /// happens while the callback thread is alive.
        /// </summary>
        private void BACKsimpleButton_Click(object sender, EventArgs e)
        {
            if(callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
            {
                int pag = 0;
                pag =Convert.ToInt32(PagActuallabelControl.Text);

                // Page 1 is the lower limit. The error goes out as a CLS_BackgroundResponseInfo
                // with StepCustom "ERROR" through callback.FireEvent, and the label stays as it
                // was.
                if (pag == 1)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "Se encuentra en la primera Pagina." });
                    return;
                }

                pag -= 1;
                // The label is updated before Gotothepage is called.
                PagActuallabelControl.Text = pag.ToString();

                Gotothepage(pag, false);
            }

               
        }
        /// <summary>
        /// Moves to the next page unless the current page already equals the number in
        /// UltimaPaglabelControl.
        /// </summary>
        private void NEXTsimpleButton_Click(object sender, EventArgs e)
        {
            if(callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
            {
                int pag = 0;
                int pagfinal = 0;

                pag = Convert.ToInt32(PagActuallabelControl.Text);
                pagfinal = Convert.ToInt32(UltimaPaglabelControl.Text);

                if (pag == pagfinal)
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "Se encuentra en la ultima Pagina." });
                    return;
                }

                pag += 1;
                PagActuallabelControl.Text = pag.ToString();

                Gotothepage(pag, false);
            }
            
           

        }

        /// <summary>
        /// Jumps to the page typed into textEdit1 when Enter is pressed, provided no callback
        /// thread is running.
        /// </summary>
        private void textEdit1_KeyDown(object sender, KeyEventArgs e)
        {
            if (callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
            {
                if (e.KeyData == Keys.Enter)
                {
                    // With a last page of 5, "3" goes to page 3, "7" is rejected with "la pagina
                    // maxima es:5", and "abc" or "0" is rejected with the minimum-page message.
                    // The box is cleared in every case.
                    int pagfinal = Convert.ToInt32(UltimaPaglabelControl.Text);
                    // The entered page must lie between 1 and the last page. Text that is not a
                    // number is treated as page 0.
                    int pag;
                    if (!int.TryParse(textEdit1.Text, out pag))
                        pag = 0;

                    if(pag <= 0)
                    {
                        textEdit1.Text = "";
                        callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "la pagina minima es: 1" });
                        return;
                    }

                    if (pag > pagfinal)
                    {
                        textEdit1.Text = "";
                        callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("la pagina maxima es:{0}", pagfinal) });
                        return;
                    }


                    PagActuallabelControl.Text = pag.ToString();
                    textEdit1.Text = "";

                    Gotothepage(pag, false);
                }
            }
        }
    }
}
