/*
 * Downloads files for the rows checked in the invoice grid and drives that grid's display, paging
 * and specific search. The PDF handler writes either a stored attachment or a Crystal report
 * export per row, adding and removing a QR code around each row. The cancellation-receipt handler
 * writes each row's AcuseCancelado text as an XML file. Both handlers and the paging and search
 * handlers share the bEnableEvents flag, which blocks a second run while one is in progress.
 * Paging and specific search copy the form's state into locals and start SearchData on a thread
 * through callback2, only when no previous thread is alive.
 */
using System;
using System.Collections.Generic;

using System.Drawing;
using System.Data;
using System.Linq;

using System.Threading;
using System.Windows.Forms;
using System.Xml;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraGrid.Localization;
using DevExpress.XtraScheduler;


namespace AuditaNET.Forms {
    public partial class xANC110012_AltoVolumen : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm {

        private void DownLoadPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {            
            // bEnableEvents is cleared while the download runs so a second click does nothing; the
            // outer finally always sets it back.
            if (bEnableEvents) {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;
                try {
                    string tmpErrores = "";

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0) {
                        string path = "";
                        FolderBrowserDialog fbd = new FolderBrowserDialog();

                        // The dialog result is not checked; a cancelled dialog leaves SelectedPath
                        // empty, so the branch below is skipped with no message, but the selection
                        // is still cleared in the finally.
                        fbd.ShowDialog();
                        path = fbd.SelectedPath;

                        if (!String.IsNullOrEmpty(path)) {
                            if (!splashScreenManager1.IsSplashFormVisible) {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }

                            // Both reports are loaded once before the loop and reused for every
                            // row, then closed in the finally that follows the loop.
                            var rBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                            var reportFileName = rBAL.GetReport(CurrentSettings.ReportNamegComprobante);
                            var reportPDFFileName = rBAL.GetReport(CurrentSettings.ReportNamegRecibos);

                            // RptFile is built from the ReportNamegRecibos report and RptPDFFile
                            // from the ReportNamegComprobante report, so rdDocument is the recibos
                            // report and rpdfDocument the comprobante report.
                            var RptFile = rBAL.GetRPTFilePath(System.IO.Path.Combine(Application.StartupPath, "RPT"), reportPDFFileName.Id);
                            var RptPDFFile = rBAL.GetRPTFilePath(System.IO.Path.Combine(Application.StartupPath, "RPT"), reportFileName.Id);

                            CrystalDecisions.CrystalReports.Engine.ReportDocument rdDocument =
                                LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(RptFile, null);

                            CrystalDecisions.CrystalReports.Engine.ReportDocument rpdfDocument =
                                LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Report.LoadRPT(RptPDFFile, null);

                            // The same csType value is passed to both BuildAndInsertQRCode and
                            // DeleteQRCode, so the insert and the delete for a row act on the same
                            // type.
                            var csType = (CurrentSatellite == SatelliteType.AuditaNET) ? 99 : 98;

                            try {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++) {
                                // Shows progress as a one-based count, for example "3 de 10" while
                                // the third of ten selected rows is handled.
                                splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1}", (i+1), TempGridCheckMarkSelection.SelectedCount));

                                var resultado = TempGridCheckMarkSelection.GetSelectedRow(i) as LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo;
                                // The output name comes from the row and
                                // CurrentSettings.OutputNameFormat; rows that produce the same
                                // name write to the same path in the chosen folder.
                                string RemName = String.Format("{0}.PDF", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(resultado, CurrentSettings.OutputNameFormat));
                                string filehandle = System.IO.Path.Combine(path, RemName);

                                var qRCodeBAL = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL();

                                var tmpCFD = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo();

                                // The new instance created above is replaced by this lookup, which
                                // can return null; the QR code is then not inserted, but the row
                                // is still exported.
                                tmpCFD = CurrentSettings.ComprobanteBAL.GetEntityObject(resultado.ID);

                                if (tmpCFD != null)
                                    qRCodeBAL.BuildAndInsertQRCode(csType, resultado.ID, resultado.Total, resultado.TipoDeCambio, resultado.VersionCFDI, tmpCFD.SelloCFD, resultado.RFCEmisor, resultado.RFCReceptor, resultado.uuid, 2);
         
                                try {

                                // A row with a stored PDF attachment (IdPDF above zero) is written
                                // as is; any other row is rendered through one of the two loaded
                                // reports.
                                if (resultado.IdPDF > 0) {
                                    var fileBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                                    var file = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo();

                                    file = fileBAL.GetFileAttach(resultado.IdPDF, true);

                                    // If the attachment cannot be loaded, nothing is written for
                                    // that row and the final message reports it.
                                    if (file != null && file.Id > 0) {

                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(filehandle, file.FileData);
                                        // The log entry is pushed only for the stored-attachment
                                        // branch, not for rows exported through a report.
                                        LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("Descargas de PDF", String.Format("{0}{1}.pdf", resultado.Serie, resultado.Folio), "", 0, "Descarga OK", resultado.Origen, "");
                                    }
                                    else tmpErrores = String.Format("No se pudo obtener el PDF de la factura con UUID [{0}]", resultado.uuid);
                                }
                                else {
                                    CrystalDecisions.CrystalReports.Engine.ReportDocument mReport = null;
                                  

                                    // The comparison is exact and case-sensitive after trimming
                                    // Origen, so only rows whose origin is exactly "Recibos de
                                    // Nómina" use the recibos report; every other origin uses the
                                    // comprobante report.
                                    if (string.Equals(resultado.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        mReport = rdDocument;
                                    else
                                        mReport = rpdfDocument;

                                    // The report is filtered to the single row by passing its ID
                                    // as text in @gMaestraIds, then exported as PDF straight to
                                    // the target path.
                                    mReport.SetParameterValue("@gMaestraIds", resultado.ID.ToString() );
                                    mReport.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, filehandle);
                                }

                              
                                }
                                finally {
                                // Runs after both branches, and when the export throws, so a QR
                                // code inserted for the row is removed as well.
                                qRCodeBAL.DeleteQRCode(csType, resultado.ID);
                                }
                            }
                            }
                            finally {
                            // Reports are closed whether or not the loop ends in an exception.
                            rdDocument.Close();
                            rdDocument.Dispose();
                            rdDocument = null;

                            rpdfDocument.Close();
                            rpdfDocument.Dispose();
                            rpdfDocument = null;
                            }

                            // The wait form is closed before any error is raised so the message
                            // box is not hidden behind it.
                            if (splashScreenManager1.IsSplashFormVisible) {
                                splashScreenManager1.CloseWaitForm();
                            }

                            // tmpErrores holds the last row whose stored PDF could not be loaded.
                            if (!String.IsNullOrEmpty(tmpErrores)) throw new Exception(tmpErrores);

                            // Reached only when every row either wrote its file or was exported
                            // without an exception and no attachment lookup failed.
                            MessageBox.Show(String.Format("Archivos descargados correctamente."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }


                }
                catch (Exception ex) {
                    // Any exception from the dialog, report loading or the loop ends the download;
                    // files written for earlier rows stay on disk, and the message shows the
                    // exception text plus its stack trace.
                    MessageBox.Show(String.Format("{0}\n{1}", ex.Message, ex.StackTrace), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally {
                    // Runs even when nothing was selected or the dialog was cancelled.
                    TempGridCheckMarkSelection?.ClearSelection();
                    bEnableEvents = true;
                    Cursor = Cursors.Default;

                    if (splashScreenManager1.IsSplashFormVisible) {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Writes the cancellation receipt of each checked row to an XML file in a chosen folder;
        /// unlike the PDF handler it shows no wait form and does not clear the selection
        /// afterwards.
        /// </summary>
        private void DescargarACBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            if (bEnableEvents) {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try {
                    string tmpErrores = "";

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0) {
                        string path = "";
                        FolderBrowserDialog fbd = new FolderBrowserDialog();

                        fbd.ShowDialog();
                        path = fbd.SelectedPath;

                        if (!String.IsNullOrEmpty(path)) {
                            // A failure on one row does not stop the loop; the remaining rows are
                            // still written.
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++) {

                                var resultado = TempGridCheckMarkSelection.GetSelectedRow(i) as LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo;

                                // Rows that are not CLS_gMaestraInfo give null from the cast and
                                // are skipped without any message.
                                if (resultado != null) {
                                    try {
                                        // The row's XML property is overwritten with its
                                        // cancellation receipt; if AcuseCancelado is null, Trim
                                        // throws and the catch reports the row as lacking a
                                        // receipt.
                                        resultado.XML = resultado.AcuseCancelado;
                                        XmlDocument xmlCFD = new XmlDocument();
                                        string tmpXML = resultado.XML.Trim();
                                        // Whitespace between tags is removed, for example "<a>\n
                                        // <b/>" becomes "<a><b/>"; whitespace inside element text
                                        // is kept.
                                        tmpXML = System.Text.RegularExpressions.Regex.Replace(tmpXML, @">\s+<", @"><");
                                        // If the writer throws, it is still closed. The error is
                                        // then reported as a missing receipt.
                                        using (var writer = new System.IO.StreamWriter(System.IO.Path.Combine(path, String.Format("{0}.xml", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(resultado, CurrentSettings.OutputNameFormat)))))
                                            writer.Write(tmpXML);
                                        // The log name joins Serie and Folio with a hyphen and an
                                        // .xml extension.
                                        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", String.Format("{0}-{1}.xml", resultado.Serie, resultado.Folio), "", 0, "Descarga OK", resultado.Origen, "");
                                    }
                                    catch (Exception) {
                                        // Only the last failing row's message is kept, since each
                                        // failure overwrites tmpErrores.
                                        tmpErrores = String.Format("La factura con UUID [{0}] no contiene Acuse de Cancelación", resultado.uuid);
                                    }
                                }

                            }

                            // Raising the collected message sends it to the catch below, which
                            // shows only the message text.
                            if (!String.IsNullOrEmpty(tmpErrores)) throw new Exception(tmpErrores);

                            MessageBox.Show(String.Format("Archivos descargados correctamente."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                catch (Exception ex) {
                    MessageBox.Show(ex.Message);
                }
                finally {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }

        private void ExpandbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            // Toggles the auto-filter row on each click.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            // Toggles the find panel on each click.
            if (ImportGrid1View.IsFindPanelVisible) {
                ImportGrid1View.HideFindPanel();
            }
            else {
                ImportGrid1View.ShowFindPanel();
            }
        }

        private void ExportExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            // Exports ImportGrid2Control1, not the ImportGrid1View shown by the print preview
            // below.
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            ImportGrid1View.ShowPrintPreview();
        }

        /// <summary>
        /// Gives the Total, Subtotal, Iva and Descuento columns currency text; every other column
        /// keeps its default text.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e) {
            // for mexican monetary data
            var mexicanCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US");
            // The number format is cloned so the negative pattern can be set on a writable copy
            // without touching the culture's own format.
            var mexNumberFormatInfo =
            (System.Globalization.NumberFormatInfo)mexicanCulture.NumberFormat.Clone();
            mexNumberFormatInfo.CurrencyNegativePattern = 14;

            // Formats with two decimals in en-US currency style, for example 1234.5 becomes
            // "$1,234.50"; a null value gives an empty string.
            var moneyText = string.Format(mexNumberFormatInfo, "{0:c2}", e.Value);

            if ((e.Column.FieldName == "Total") || (e.Column.FieldName == "Subtotal") || (e.Column.FieldName == "Iva") || (e.Column.FieldName == "Descuento"))
                e.DisplayText = moneyText;
        }

        /// <summary>
        /// Fills the unbound tax columns listed in columnasNuevas from dtFacturasImpuestos; only
        /// reads are handled, and values the grid tries to set are ignored.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e) {
            if (columnasNuevas.Contains(e.Column.FieldName)) {
                if (e.IsGetData) {
                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo row = (LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo)e.Row;
                    if (row != null) {
                        if (dtFacturasImpuestos != null && dtFacturasImpuestos.Rows.Count > 0) {
                            // The filter pairs the row's ID with the column's field name as the
                            // tax key, for example ID=15 and column "ISR" gives "ID=15 AND
                            // IMP='ISR'".
                            DataRow[] drArray = dtFacturasImpuestos.Select(string.Format("ID={0} AND IMP='{1}'", row.ID, e.Column.FieldName.Trim()));

                            // Only the first matching row is used; with no match, or an empty
                            // table, the cell value is left unset.
                            if (drArray.Length > 0) {
                                // IMPORTE is turned into text and parsed with the current culture
                                // before ToCurrency formats it with the row.
                                double importe = Convert.ToDouble(drArray[0]["IMPORTE"].ToString());

                                e.Value = ToCurrency(importe, row);
                            }
                        }
                    }
                }
            }
        }
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e) {
            // Negative handles are not data rows (such as group rows), so they keep the default
            // style.
            if (e.RowHandle < 0)
                return;

            // Convert.ToBoolean gives false for a null cell, so rows without a Cancelado value are
            // not highlighted.
            var cancelada = Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"]));

            if (cancelada) {
                // Cancelled rows get a gradient from Salmon to SeaShell using both back colors.
                e.Appearance.BackColor = Color.Salmon;
                e.Appearance.BackColor2 = Color.SeaShell;
            }
        }
        /// <summary>
        /// Saves the grid layout each time it changes, under a name chosen by the current origin;
        /// any error while saving is swallowed so the grid keeps working.
        /// </summary>
        private void ImportGrid1View_Layout(object sender, EventArgs e) {
            try {
                var CtrllData = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();
                CtrllData.SaveDevexpressLayout(GetNameLayout(OrigenSeleccionado), ImportGrid1View);

            }
            catch {
            }

        }
        private void ExportarZalbenobarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        }

        /// <summary>
        /// Returns the system connection string of the project with the given ID, or an empty
        /// string when the license service does not return the project.
        /// </summary>
        private string BuscaConexionZalbeno(int IDproy) {
            try {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project pBAL = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy service = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                // The license service is activated before the project is requested from it.
                service.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo pEntity = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                pEntity = service.GetProject(IDproy);
                if (pEntity != null) {

                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 tmpCn = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    // The placeholder instance is replaced by the object built from the project.
                    tmpCn = pBAL.GetConnectionStringsObject(pEntity);

                    return tmpCn.SystemConnectionString;
                }

                return "";

            }
            catch (Exception ex) {
                // Any failure is rethrown as a new Exception that carries only the original
                // message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Same lookup as BuscaConexionZalbeno, but returns the project's DbSystem, or "" when the
        /// project is not found.
        /// </summary>
        private string BuscaBaseDatosZalbeno(int IDproy) {
            try {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project pBAL = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy service = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                service.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo pEntity = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                pEntity = service.GetProject(IDproy);
                if (pEntity != null) {

                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 tmpCn = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();
                    tmpCn = pBAL.GetConnectionStringsObject(pEntity);

                    return tmpCn.DbSystem;
                }

                return "";

            }
            catch (Exception ex) {
                // As in BuscaConexionZalbeno, the rethrown exception carries only the original
                // message.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Creates a new export business object on each call and returns its answer for the given
        /// connection string.
        /// </summary>
        private bool VerificaConexionZalbeno(string StringConexionZalbeno) {
            var ZalbenoExportBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();
            return ZalbenoExportBAL.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Creates a new export business object on each call and returns its answer for the given
        /// connection string.
        /// </summary>
        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno) {
            var ZalbenoExportBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();
            return ZalbenoExportBAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        private void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        }

        /// <summary>
        /// Loads the next page; a non-numeric page or total text throws in Convert.ToInt32 and ends
        /// in the catch, which restores bEnableEvents.
        /// </summary>
        private void NextsimpleButton_Click(object sender, EventArgs e) {
            try {
                if (Convert.ToInt32(TotalPagtextEdit.Text) > 0) {

                    var page = Convert.ToInt32(PagetextEdit.Text);
                    var totalPag = Convert.ToInt32(TotalPagtextEdit.Text);

                    // On the last page, for example page 5 of 5, the user is told the limit is
                    // reached and nothing loads; from page 3 of 5 page 4 is requested.
                    if (page == totalPag) {
                        MessageBox.Show("Límite de páginas alcanzado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    // A new search starts only when no earlier search thread exists or it has
                    // finished; otherwise the click does nothing.
                    if (callback2.ThreadToRun == null || !callback2.ThreadToRun.IsAlive) {
                        // Events, the pivot and both page buttons are disabled before the thread
                        // starts so no further search can be requested meanwhile.
                        bEnableEvents = false;
                        ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                        NextsimpleButton.Enabled = false;
                        PrevsimpleButton.Enabled = false;

                        page = Convert.ToInt32(PagetextEdit.Text) + 1;

                        LoadingSplash.Show("Espere un momento", "Cargando Página " + page.ToString() + " de comprobantes del mes y año seleccionado...");

                        var origenes = this.OrigenlabelControl.Text;

                        var AgrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                        // busqueda por agrupacion
                        var Anio = AnioSeleccionado;
                        var filas = _Filas;
                        var Mes = MesSeleccionado;

                        // Form state is copied into locals, which the lambda captures; the
                        // _glbRFCReceptor, _glbRFCEmisor and _glbUUID fields are instead read when
                        // the thread runs.
                        var CurrentSettings_ = CurrentSettings;
                        var CurrentSatellite_ = CurrentSatellite;
                        var OrigenesConsultados_ = OrigenesConsultados;
                        var IsCancelledVisible = m_IsCancelledVisible;
                        var AgrupacionesList_ = AgrupacionesList;

                        base.SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                        // Next passes true and 1 as the last two arguments, Prev passes true and
                        // 2, and the specific search passes false and 0.
                        callback2.RunMethod(new Thread(() => SearchData(origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, Anio, Mes, page, filas, CurrentSatellite_, IsCancelledVisible, _glbRFCReceptor, _glbRFCEmisor, _glbUUID, true, 1)));
                    }
                }

            }
            catch (Exception ex) {
                bEnableEvents = true;
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }
        /// <summary>
        /// Loads the previous page; unlike Next, the thread check comes first and the page must be
        /// above 1, so page 2 requests page 1 and page 1 does nothing.
        /// </summary>
        private void PrevsimpleButton_Click(object sender, EventArgs e) {
            try {
                if (callback2.ThreadToRun == null || !callback2.ThreadToRun.IsAlive) {
                    if (Convert.ToInt32(PagetextEdit.Text) > 1) {
                        bEnableEvents = false;
                        ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                        NextsimpleButton.Enabled = false;
                        PrevsimpleButton.Enabled = false;

                        var page = Convert.ToInt32(PagetextEdit.Text) - 1;

                        LoadingSplash.Show("Espere un momento", "Cargando Página " + page.ToString() + " de comprobantes del mes y año seleccionado...");

                        var origenes = this.OrigenlabelControl.Text;

                        var AgrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                        // busqueda por agrupacion
                        var Anio = AnioSeleccionado;
                        var filas = _Filas;
                        var Mes = MesSeleccionado;

                        var CurrentSettings_ = CurrentSettings;
                        var CurrentSatellite_ = CurrentSatellite;
                        var OrigenesConsultados_ = OrigenesConsultados;
                        var IsCancelledVisible = m_IsCancelledVisible;
                        var AgrupacionesList_ = AgrupacionesList;

                        base.SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                        callback2.RunMethod(new Thread(() => SearchData(origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, Anio, Mes , page, filas, CurrentSatellite_, IsCancelledVisible, _glbRFCReceptor, _glbRFCEmisor, _glbUUID,true, 2)));
                    }
                }
            }
            catch (Exception ex) {
                bEnableEvents = true;
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Opens the specific-search dialog, then reruns the search from page 1 with the filters it
        /// returns, unless the dialog leaves noFilters set.
        /// </summary>
        private void EspecificSearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
        
            using (AuditaNET.Forms.Utilerias.xANR100010FF BusquedaEspecifica = new AuditaNET.Forms.Utilerias.xANR100010FF()) {

               
                // Month and year are taken from the editors here, so the search uses them even if
                // they were changed since the last load.
                MesSeleccionado = MonthComboBoxEdit.SelectedItem.ToString();
                AnioSeleccionado = Convert.ToInt32(AnioSpinEdit.EditValue);
           
              

                // A specific search always starts again from the first page.
                PagetextEdit.Text = "1";
           
                var origenes = string.Empty;

                bool poseeClientes = false;
                bool poseeProveedores = false;
                bool poseeRecibos = false;


                // Vamos a saber exactamente que orígenes de comprobantes serán los que se mandaran a consultaer acorde
                // a las agrupaciones que seleccionó el usuario
                List<int> AgrupacionIdList = new List<int>();
                AgrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;
                origenes = OrigenlabelControl.Text;

                // Marks each of the three origins that has at least one selected agrupacion of
                // that origin in AgrupacionesList.
                foreach (int Agrupacion in AgrupacionIdList) {

                    if (AgrupacionesList.Exists(x => x.Origen == "Clientes" && x.Id == Agrupacion))
                        poseeClientes = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Proveedores" && x.Id == Agrupacion))
                        poseeProveedores = true;
                    if (AgrupacionesList.Exists(x => x.Origen == "Recibos de Nómina" && x.Id == Agrupacion))
                        poseeRecibos = true;

                }

                // Vamos a ajustar los ORIGENES dependiendo de lo que inicialmente trae el ruteador general
                if (!poseeClientes)
                    origenes = RemoveOrigen(origenes, "Clientes");
                else
                    AddOrigen("Clientes");

                if (!poseeProveedores)
                    origenes = RemoveOrigen(origenes, "Proveedores");
                else
                    AddOrigen("Proveedores");

                if (!poseeRecibos) {
                    origenes = RemoveOrigen(origenes, "Recibos de Nómina");
                }
                else
                    AddOrigen("Recibos de Nómina");

                string tiposDeDocumento = string.Empty;

                // Builds a comma-separated list of TipoComprobante values, with quotes stripped,
                // from the monthly summary rows of every selected agrupacion.
                foreach (var Agrupacion in AgrupacionIdList) {
                    var filteredRows = dtdataResumenMensual.Select(String.Format("AgrupacionId={0}", Agrupacion));
                    if (filteredRows != null && filteredRows.Count() > 0) {

                        foreach (var agr in filteredRows) { 
                            string tipoComprobante = agr["TipoComprobante"].ToString().Replace("'","");
                            // The duplicate check is a substring test on the list so far, for
                            // example rows 'I', 'E', 'I' give "I,E", and a value contained in one
                            // already listed is not added.
                            if (!tiposDeDocumento.Contains(tipoComprobante)) {

                                tiposDeDocumento += string.IsNullOrWhiteSpace(tiposDeDocumento) ? string.Format("{0}",tipoComprobante) : string.Format(",{0}", tipoComprobante);
                            }

                        }
                    
                    }
                
                }
                // busqueda por agrupacion

                var Anio = AnioSeleccionado;
                var mes = MonthComboBoxEdit.Properties.Items.IndexOf(MesSeleccionado) + 1;
                var Origen = this.OrigenlabelControl.Text;


                BusquedaEspecifica.anio = Anio;
                BusquedaEspecifica.mes = MesSeleccionado;
                // The dialog receives the origins with their quotes removed.
                BusquedaEspecifica.Origenes = origenes.Replace("'", "");
                BusquedaEspecifica.TipoDocumento = tiposDeDocumento;
                BusquedaEspecifica.frmRFCReceptor = _glbRFCReceptor;
                BusquedaEspecifica.frmRFCEmisor = _glbRFCEmisor;
                BusquedaEspecifica.frmUUID = _glbUUID;
                BusquedaEspecifica.noFilters = _isOrigLoad;

                // The filters are read back however the dialog is closed.
                BusquedaEspecifica.ShowDialog();

                _glbRFCReceptor = BusquedaEspecifica.frmRFCReceptor;
                _glbRFCEmisor = BusquedaEspecifica.frmRFCEmisor;
                _glbUUID = BusquedaEspecifica.frmUUID;
                _isOrigLoad = BusquedaEspecifica.noFilters;


                // The search runs only when no earlier thread is alive and the dialog did not
                // leave noFilters set.
                if ((callback2.ThreadToRun == null || !callback2.ThreadToRun.IsAlive) && !_isOrigLoad) {

                    bEnableEvents = false;
                    ctrL_GeneralAgrupacion1.pivot.Enabled = false;
                    NextsimpleButton.Enabled = false;
                    PrevsimpleButton.Enabled = false;

                    // Each later filter overwrites the label, so a UUID wins over RFC Emisor,
                    // which wins over RFC Receptor; with no filter the label keeps its text.
                    if (!string.IsNullOrWhiteSpace(_glbRFCReceptor)) {
                        lblBusquedaEspeciflabelControl.Text = string.Format("Busqueda especifica por:  RFC Receptor - {0}", _glbRFCReceptor);
                    }

                    if (!string.IsNullOrWhiteSpace(_glbRFCEmisor)) {
                        lblBusquedaEspeciflabelControl.Text = string.Format("Busqueda especifica por:  RFC Emisor - {0}", _glbRFCEmisor);
                    }

                    if (!string.IsNullOrWhiteSpace(_glbUUID)) {
                        lblBusquedaEspeciflabelControl.Text = string.Format("Busqueda especifica por:  RFC UUID - {0}", _glbUUID);
                    }


                    // PagetextEdit was set to "1" above, so this is always the first page.
                    var page = Convert.ToInt32(PagetextEdit.Text);
                    LoadingSplash.Show("Espere un momento", "Cargando Página " + page.ToString() + " de comprobantes del mes y año seleccionado...");

                    var filas = _Filas;

                    var CurrentSettings_ = CurrentSettings;
                    var CurrentSatellite_ = CurrentSatellite;
                    var OrigenesConsultados_ = OrigenesConsultados;
                    var IsCancelledVisible = m_IsCancelledVisible;
                    var AgrupacionesList_ = AgrupacionesList;

                    base.SetProgramMessage("Cargando comprobantes del mes y año seleccionado...");

                    // origenes is the adjusted origin list, and MesSeleccionado is a field read
                    // when the thread runs.
                    callback2.RunMethod(new Thread(() => SearchData(origenes, AgrupacionIdList, AgrupacionesList_, OrigenesConsultados_, CurrentSettings_, Anio, MesSeleccionado, page, filas, CurrentSatellite_, IsCancelledVisible, _glbRFCReceptor, _glbRFCEmisor, _glbUUID,false ,0)));
                }
            }
        }
    }
}
