/*
 * Shows a grid of invoices related to a given RFC, loaded once when the form opens and taken from
 * either the article 69 or the article 69-B business layer, chosen by CurrentArticle. Each row
 * carries a Marcar flag; the ribbon actions (view XML, view PDF, save XML, save PDF) work on every
 * row whose Marcar is true. The IsAuditaNet column decides, row by row, whether the XML and report
 * come from the SAT store or the company store. The inherited bEnableEvents flag is cleared at the
 * start of each action and restored in its finally block, so an action cannot run again until the
 * one in progress has finished.
 */
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.AuditaNET;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections;
using System.Data;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using System.Drawing;
using DevExpress.XtraBars.Ribbon;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.eBook;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using System.IO;
using System.Diagnostics;
using System.Linq;
using System.Text.RegularExpressions;
using System.Runtime.InteropServices;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraSplashScreen;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.WinForms.eBook.Controls;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANR180010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Num_doc of the focused row, written by the focus handler and read by the Marcar handler
        /// to find the row it toggles; it is 0 until a row is focused.
        /// </summary>
        int IDSeleccionada;

        /// <summary>
        /// Chooses which business layer the Load handler queries; a caller that never sets
        /// CurrentArticle gets Articulo69, the value 0.
        /// </summary>
        public enum ArticleType
        {
            Articulo69 = 0,
            Articulo69B = 1
        }
        /// <summary>
        /// RFC and CurrentArticle must be set before the form loads, because the Load handler reads
        /// them once to fill the grid.
        /// </summary>
        public string RFC { get; set; }
        public ArticleType CurrentArticle { get; set; }

        /// <summary>
        /// Two XML sources: the SAT one is used for rows whose IsAuditaNet is true, the other for
        /// the rest.
        /// </summary>
        readonly CLS_gMaestraSAT_BAL m_gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
        readonly CLS_gMaestraBAL m_gMaestraBAL = new CLS_gMaestraBAL();

        public xANR180010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Fills the grid the first time the form loads; bStart is cleared at once, so a later Load
        /// does no work.
        /// </summary>
        private void xANR180010_Load(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;

                // While bEnableEvents is false the ribbon handlers do nothing, so the user cannot
                // act on a grid that is still being filled.
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    try
                    {
                        this.Cursor = Cursors.WaitCursor;
                        FormNameBarStaticItem.Caption = this.Name;
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        splashScreenManager1.SetWaitFormDescription("Espere un momento por favor...");

                        // Both layers are built, but only the one that CurrentArticle picks is
                        // queried.
                        var facturasRelacionadas = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69BAL();
                        var facturasRelacionadasB = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69.CLS_Articulo69B_BAL();

                        if (CurrentArticle == ArticleType.Articulo69)
                            DocumentosgridControl.DataSource = facturasRelacionadas.GetRelatedInvoicesByRFC(RFC);
                        else
                            DocumentosgridControl.DataSource = facturasRelacionadasB.GetRelatedInvoicesByRFC(RFC);

                        // Makes the grid rebuild its rows and footer summaries from the new
                        // source.
                        DocumentosgridControl.RefreshDataSource();

                    }
                    catch (Exception ex)
                    {
                        // A failed query is reported in a message box and leaves the grid without
                        // data; the form stays open.
                        MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    finally
                    {
                        // The finally block closes the wait form and turns events back on whether
                        // the query succeeded or not.
                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.CloseWaitForm();
                        }
                        this.Cursor = Cursors.Default;
                        bEnableEvents = true;
                        SetProgramMessage("");
                    }

                }
            }
        }

        /// <summary>
        /// Stores the Num_doc of the newly focused row; any failure, such as no row or a null
        /// value, is ignored and the previous ID stays.
        /// </summary>
        private void gridViewFacturas_FocusedRowChanged(object sender, DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs e)
        {
            try
            {
                // The ID is stored only when the sending view reports IsDetailView true.
                if ((sender as GridView).IsDetailView)
                {
                    DataRow drFocused = (sender as ColumnView).GetFocusedDataRow();
                    IDSeleccionada = Convert.ToInt32(drFocused["Num_doc"]);
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Flips Marcar on the DataTable row whose Num_doc equals IDSeleccionada, rather than on
        /// the row under the cursor.
        /// </summary>
        private void repositoryItemCheckEdit4_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                DataRow[] drs;
                string filtro;

                //Obtiene el registro seleccionado
                filtro = string.Format("Num_doc = {0}", IDSeleccionada);
                // With IDSeleccionada 42 the filter is "Num_doc = 42"; if no row matches, drs[0]
                // throws and the empty catch swallows it, so nothing is toggled.
                drs = (DocumentosgridControl.DataSource as DataTable).Select(filtro);
                if ((bool)drs[0]["Marcar"])
                {
                    drs[0]["Marcar"] = false;
                }
                else
                {
                    drs[0]["Marcar"] = true;
                }
            }
            catch
            {
            }
        }

        #region Acciones Ribbon
        /// <summary>
        /// Paints cancelled invoices with a salmon-to-seashell background.
        /// </summary>
        private void DocumentosgridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Negative row handles belong to rows that are not data rows in the grid, so they are
            // skipped.
            if (e.RowHandle >= 0)
            {
                // Reads the Cancelado value of the row; true gives that row the cancelled colours.
                if (Convert.ToBoolean(DocumentosgridView.GetRowCellValue(e.RowHandle, DocumentosgridView.Columns["Cancelado"])))
                {
                    e.Appearance.BackColor = Color.Salmon;
                    e.Appearance.BackColor2 = Color.SeaShell;
                }
            }
        }
        /// <summary>
        /// Exports the grid as it is shown and opens the result, under the usual bEnableEvents
        /// guard.
        /// </summary>
        private void ExportExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Exportando a Excel...");
                    CLS_Excel.ExportAndOpenExcelFile(DocumentosgridControl);
                }
                catch (Exception x)
                {
                    MessageBox.Show(string.Format("ExportExcel: {0}", x.Message));
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Opens the grid's ribbon print preview, using the same guard and cleanup as the Excel
        /// export.
        /// </summary>
        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Abriendo vista preliminar...");
                    DocumentosgridControl.ShowRibbonPrintPreview();
                }
                catch (Exception x)
                {
                    MessageBox.Show(string.Format("PrintPreview: {0}", x.Message));
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                    bEnableEvents = true;
                }
            }

        }

        /// <summary>
        /// Shows the XML of exactly one marked row in a modal viewer; zero or several marked rows
        /// get a message and no viewer.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    RibbonControl.Focus();
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Abriendo formulario de visualización...");

                    DataTable dtable = DocumentosgridControl.DataSource as DataTable;
                    // Select returns every row whose Marcar is true, or an empty array when none
                    // is marked.
                    DataRow[] adrSelected = dtable.Select(string.Format("{0}", "Marcar = True"));

                    if (adrSelected != null && adrSelected.Length > 0)
                    {
                        // The viewer takes a single record, so a selection of more than one row is
                        // refused here.
                        if (adrSelected.Length == 1)
                        {
                            using (xANV100010 form = new xANV100010())
                            {
                                foreach (DataRow dr in adrSelected)
                                {
                                    CLS_gMaestraInfo oGMaestraInfo = new CLS_gMaestraInfo()
                                    {
                                        ID = Convert.ToInt32(dr["num_doc"]),
                                    };

                                    // IsAuditaNet picks the store: true reads the XML from the SAT
                                    // layer, false from the company layer.
                                    if (Convert.ToBoolean(dr["IsAuditaNet"]))
                                    {
                                        oGMaestraInfo.XML = m_gMaestraSATBAL.GetXML(oGMaestraInfo.ID);
                                    }
                                    else
                                    {
                                        oGMaestraInfo.XML = m_gMaestraBAL.GetXML(oGMaestraInfo.ID);
                                    }

                                    // Treats null, empty and whitespace-only XML alike and aborts
                                    // with a message, so the viewer never opens on a blank
                                    // document.
                                    if (string.IsNullOrEmpty(oGMaestraInfo.XML) || 0 == string.Compare(oGMaestraInfo.XML.Trim(), string.Empty, true))
                                    {
                                        throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                                    }

                                    form.gMaestraInfo = oGMaestraInfo;
                                    form.ShowDialog();
                                    // The row is unmarked only after the viewer closes; if the XML
                                    // is missing the throw skips this and the row stays marked.
                                    dr["Marcar"] = false;
                                }
                            }

                            // Commits the Marcar change so the table does not keep it as a pending
                            // edit.
                            dtable.AcceptChanges();
                        }
                        else
                        {
                            MessageBox.Show("Solo debe seleccionar un xml para poder visualizarlo.", "Ver XML", MessageBoxButtons.OK);
                        }
                    }
                    else
                    {
                        MessageBox.Show("No se ha seleccionado para visualizar.", "Ver XML", MessageBoxButtons.OK);
                    }
                }
                catch (Exception x)
                {
                    MessageBox.Show("VerXMLbarButtonItem_ItemClick:" + x.Message);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Builds report output for every marked row, sending company rows to the GetComprobantes
        /// report and SAT rows to GetComprobantesSAT, each with a comma-separated list of IDs.
        /// </summary>
        private void VerPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                RibbonControl.Focus();
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Abriendo para visualizar...");

                    //Obtiene los datos dónde se encuentra el reporte
                    DataTable dtable = DocumentosgridControl.DataSource as DataTable;
                    DataRow[] adrSelected = dtable.Select(string.Format("{0}", "Marcar = True"));
                    CLS_ReportInfo oReportInfo = null;

                    // The inner count check repeats this test, so the loop body runs whenever this
                    // branch is taken.
                    if (adrSelected != null && adrSelected.Length >= 1)
                    {
                        CLS_gMaestraInfo oGMaestraInfo = new CLS_gMaestraInfo();
                        CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
                        ArrayList arrGMaestraIds = new ArrayList();
                        string strGMaestraIds = string.Empty;
                        string strGMaestraIdsSAT = string.Empty;
                        CLS_ReportInfo oReportInfoSAT = null;

                        SetProgramMessage("Gerando Reporte...");

                        if (adrSelected != null && adrSelected.Count() > 0)
                        {
                            foreach (DataRow drSelected in adrSelected)
                            {
                                bool esSAT = Convert.ToBoolean(drSelected["IsAuditaNet"]);
                                if (esSAT)
                                {
                                    // SAT rows keep their own report and ID list, so a mixed
                                    // selection prints each row with the report chosen for its
                                    // own source (IsAuditaNet).
                                    oReportInfoSAT = oReportBAL.GetReport("GetComprobantesSAT");
                                }
                                else
                                {
                                    oReportInfo = oReportBAL.GetReport("GetComprobantes");
                                }

                                // Each row needs the report for its own source; a missing report
                                // stops the whole action before any output is produced.
                                if ((esSAT ? oReportInfoSAT : oReportInfo) == null)
                                {
                                    throw new Exception("No se ha encontrado el reporte.");
                                }

                                // oGMaestraInfo is reused across the loop, so after it ends it
                                // holds the ID of the last marked row. Marked rows 5 (company), 7
                                // (SAT) and 9 (company) give strGMaestraIds "5,9" and
                                // strGMaestraIdsSAT "7".
                                oGMaestraInfo.ID = Convert.ToInt32(drSelected["num_doc"]);
                                if (esSAT)
                                    strGMaestraIdsSAT = string.IsNullOrEmpty(strGMaestraIdsSAT) ? oGMaestraInfo.ID.ToString() : string.Format("{0},{1}", strGMaestraIdsSAT, oGMaestraInfo.ID);
                                else
                                    strGMaestraIds = string.IsNullOrEmpty(strGMaestraIds) ? oGMaestraInfo.ID.ToString() : string.Format("{0},{1}", strGMaestraIds, oGMaestraInfo.ID);
                                drSelected["Marcar"] = false;
                            }
                        }

                        // The company ID string is added even when it is empty; the empty check
                        // below decides whether that report is run.
                        arrGMaestraIds.Add(strGMaestraIds);

                        CLS_QRCodeBAL clsBalQRCode = new CLS_QRCodeBAL();
                        CLS_gComprobanteInfo oGComprobanteInfo = new CLS_gComprobanteInfo();
                        // The QR step uses the last marked row only: its IsAuditaNet picks the
                        // layer and its ID, left in oGMaestraInfo, picks the voucher.
                        if (Convert.ToBoolean(adrSelected[adrSelected.Length - 1]["IsAuditaNet"]))
                            oGComprobanteInfo = (new CLS_gComproanteSAT_BAL()).GetEntityObject(oGMaestraInfo.ID);
                        else
                            oGComprobanteInfo = new CLS_gComprobanteBAL().GetEntityObject(oGMaestraInfo.ID);
                        if (oGComprobanteInfo != null)
                        {
                            // Inserts a QR row under key 99 for that ID; it is removed with the
                            // same key and ID after both reports have run.
                            clsBalQRCode.BuildAndInsertQRCode(99, oGMaestraInfo.ID, (decimal)oGMaestraInfo.Total, (decimal)oGMaestraInfo.TipoDeCambio, oGMaestraInfo.VersionCFDI, oGComprobanteInfo.SelloCFD, oGMaestraInfo.RFCReceptor, oGMaestraInfo.uuid, 2);
                        }

                        CLS_Report oReport = new CLS_Report()
                        {
                            connectionString = GLOBAL.CONFIG.SystemConnectionString
                        };

                        // A report runs only for a source that had at least one marked row, so a
                        // selection of only SAT rows runs only the SAT report.
                        if (!string.IsNullOrEmpty(strGMaestraIds))
                            oReport.PerformReport(oReportInfo.Id, arrGMaestraIds, 0);
                        if (!string.IsNullOrEmpty(strGMaestraIdsSAT))
                            oReport.PerformReport(oReportInfoSAT.Id, new ArrayList { strGMaestraIdsSAT }, 0);

                        // Removes the QR row inserted above, using the same key 99 and the same
                        // last-row ID.
                        clsBalQRCode.DeleteQRCode(99, oGMaestraInfo.ID);

                        ProgramMessageBarStaticItem.Caption = "";
                        // Commits the cleared Marcar flags; an exception before this leaves them
                        // as pending edits in the table.
                        dtable.AcceptChanges();
                    }
                    else
                    {
                        MessageBox.Show("No se ha seleccionado Documentos a visualizar.", "Ver PDF", MessageBoxButtons.OK);
                    }
                }
                catch (Exception x)
                {
                    MessageBox.Show(x.Message + Environment.NewLine + x.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Writes the XML of each marked row to a folder the user picks, one file per row.
        /// </summary>
        private void DescargarXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            RibbonControl.Focus();
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    DataTable dtable = DocumentosgridControl.DataSource as DataTable;
                    DataRow[] adrSelected = dtable.Select(string.Format("{0}", "Marcar = True"));

                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Preparando la descarga...");
                    if (adrSelected.Length >= 1)
                    {
                        string txtFilePath = "";
                        // The save dialog serves only to pick a folder; the file name typed in it
                        // is dropped and only its directory is kept.
                        using (SaveFileDialog fsave = new SaveFileDialog { FileName = "Guardar Como..." })
                        {
                            if (fsave.ShowDialog() == DialogResult.OK)
                            {
                                txtFilePath = Path.GetDirectoryName(fsave.FileName);
                            }
                        }
                        // When the dialog is cancelled the path stays empty, and the action ends
                        // with no message and every mark unchanged.
                        if (!string.IsNullOrEmpty(txtFilePath))
                        {
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                            }
                            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            // Lets the wait form paint before the loop, which runs on the UI
                            // thread.
                            Application.DoEvents();
                            //Proceso para Descargar
                            int i = 0;
                            foreach (DataRow dr in adrSelected)
                            {
                                i += 1;
                                splashScreenManager1.SetWaitFormDescription("Descargando XML......" + i.ToString() + " de " + adrSelected.Length.ToString());

                                CLS_gMaestraInfo oGMaestraInfo = new CLS_gMaestraInfo() { ID = Convert.ToInt32(dr["num_doc"]) };

                                if (Convert.ToBoolean(dr["IsAuditaNet"]))
                                {
                                    oGMaestraInfo.XML = m_gMaestraSATBAL.GetXML(oGMaestraInfo.ID);
                                }
                                else
                                {
                                    oGMaestraInfo.XML = m_gMaestraBAL.GetXML(oGMaestraInfo.ID);
                                }

                                // A null XML stops the loop; files already written stay on disk
                                // and their rows are already unmarked.
                                if (oGMaestraInfo.XML == null) throw new Exception("No se encontro el XML");
                                string content = oGMaestraInfo.XML.Trim();
                                // Removes whitespace between tags, so "<a>\n  <b/>" becomes
                                // "<a><b/>"; whitespace inside text nodes is kept.
                                content = Regex.Replace(content, ">\\s+<", "><");
                                // The file is named RFC_FolioSAT.xml, for example ABC_12.xml; rows
                                // with the same RFC and folio write to the same path, and the
                                // later row's file replaces the earlier one.
                                StreamWriter sw = new StreamWriter(Path.Combine(txtFilePath, string.Format("{0}_{1}.xml", dr["RFC"].ToString(), dr["FolioSAT"].ToString())));
                                sw.Write(content);
                                sw.Close();
                                // Each row is unmarked as soon as its file is written, so after an
                                // error the rows still marked are the ones not yet saved.
                                dr["Marcar"] = false;
                            }

                            SetProgramMessage("");
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }
                            Cursor = Cursors.Default;
                            MessageBox.Show("Descargar Finalizada", "Descargar", MessageBoxButtons.OK);

                            dtable.AcceptChanges();
                        }
                    }
                    else
                    {
                        MessageBox.Show("No se ha seleccionado XML a Descargar.", "Descargar XML", MessageBoxButtons.OK);
                    }
                }
                catch (Exception ex)
                {
                    // The wait form is closed before the message box so the box is not hidden
                    // behind it; finally checks again.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    this.Cursor = Cursors.Default;
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Exports each marked row to its own PDF in a folder the user picks, loading the row's
        /// report file directly and passing its single ID.
        /// </summary>
        private void DescargaPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            Ribbon.Focus();
            if (bEnableEvents)
            {
                bEnableEvents = false;

                Cursor.Current = Cursors.WaitCursor;

                try
                {
                    SetProgramMessage("Preparando la exportacion...");

                    CLS_GeneralConfig_BAL oBal = new CLS_GeneralConfig_BAL();

                    var cofigInfo = oBal.GetGeneralConfigInfo();

                    DataTable dtable = DocumentosgridControl.DataSource as DataTable;
                    // Same selection rule as the other actions: every row whose Marcar is true.
                    DataRow[] adrSelected = dtable.Select(string.Format("{0}", "Marcar = True"));

                    if (adrSelected != null && adrSelected.Length >= 1)
                    {
                        string txtFilePath = "";
                        // As with the XML download, only the directory of the chosen name is used,
                        // and cancelling ends the action silently.
                        using (System.Windows.Forms.SaveFileDialog fsave = new SaveFileDialog()
                        {
                            FileName = "Save Here",
                            RestoreDirectory = true
                        })
                        {
                            if (fsave.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                txtFilePath = Path.GetDirectoryName(fsave.FileName);
                            }
                        }
                        if (!string.IsNullOrEmpty(txtFilePath))
                        {
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                            }
                            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            Application.DoEvents();

                            //Proceso para Exportar a PDF
                            int i = 0;

                            // Each row is exported on its own with its own report, unlike Ver PDF,
                            // which sends the IDs of each source to that source's report.
                            if (adrSelected != null && adrSelected.Count() > 0)
                            {
                                foreach (DataRow dr in adrSelected)
                                {
                                    i += 1;
                                    splashScreenManager1.SetWaitFormDescription("Descargando PDF......" + i.ToString() + " de " + adrSelected.Length.ToString());

                                    CLS_gMaestraInfo oGMaestraInfo = new CLS_gMaestraInfo() { ID = Convert.ToInt32(dr["num_doc"]) };

                                    CLS_QRCodeBAL clsBalQRCode = new CLS_QRCodeBAL();
                                    var gComprobanteInfo = new CLS_gComprobanteInfo();
                                    CLS_ReportBAL ReportsBAL = new CLS_ReportBAL();
                                    CLS_ReportInfo ReportInfo = null;

                                    // IsAuditaNet picks both the voucher layer and the report, so
                                    // SAT and company rows are rendered by different reports.
                                    if (Convert.ToBoolean(dr["IsAuditaNet"]))
                                    {
                                        gComprobanteInfo = (new CLS_gComproanteSAT_BAL()).GetEntityObject(oGMaestraInfo.ID);
                                        ReportInfo = ReportsBAL.GetReport("GetComprobantesSAT");
                                    }
                                    else
                                    {
                                        gComprobanteInfo = new CLS_gComprobanteBAL().GetEntityObject(oGMaestraInfo.ID);
                                        ReportInfo = ReportsBAL.GetReport("GetComprobantes");
                                    }

                                    // A missing report stops the loop; PDFs written for earlier
                                    // rows stay on disk.
                                    if (ReportInfo == null)
                                    {
                                        throw new Exception("No se encuentra el reporte");
                                    }

                                    if (gComprobanteInfo != null)
                                    {
                                        // The QR row for this ID is inserted before the export and
                                        // removed after it, so the QR data for each row exists
                                        // only while that row's PDF is produced.
                                        clsBalQRCode.BuildAndInsertQRCode(99, oGMaestraInfo.ID, (decimal)oGMaestraInfo.Total, (decimal)oGMaestraInfo.TipoDeCambio, oGMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, oGMaestraInfo.RFCReceptor, oGMaestraInfo.uuid, 2);
                                    }


                                    string filename = string.Format("{0}_{1}.PDF", dr["RFC"].ToString(), dr["FolioSAT"].ToString());
                                    string path_filename = Path.Combine(txtFilePath, filename);

                                    // The report file is looked up by report ID in an RPT folder
                                    // under the current working directory.
                                    string ReportRptPath = ReportsBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), ReportInfo.Id);
                                    Hashtable htParameters = new Hashtable();
                                    // Only this row's ID goes in @gMaestraIds, so each PDF covers
                                    // one voucher; Ver PDF passes a comma-separated list to the
                                    // same parameter.
                                    htParameters.Add("@gMaestraIds", oGMaestraInfo.ID.ToString());
                                    using (ReportDocument rptDoc = CLS_Report.LoadRPT(ReportRptPath, htParameters))
                                    {
                                        // The file name follows the XML rule, RFC_FolioSAT.PDF,
                                        // and an existing file at that path is overwritten by the
                                        // export.
                                        rptDoc.ExportToDisk(ExportFormatType.PortableDocFormat, path_filename);
                                    }

                                    // Removed with the same key 99 and ID used for the insert
                                    // above.
                                    clsBalQRCode.DeleteQRCode(99, oGMaestraInfo.ID);

                                    dr["Marcar"] = false;
                                }
                            }

                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }
                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            // Commits the cleared marks once every file has been written.
                            dtable.AcceptChanges();
                        }
                    }
                    else
                    {
                        MessageBox.Show("No se ha seleccionado Documentos a Descargar.", "Descargar PDF", MessageBoxButtons.OK);
                    }
                }
                catch (Exception x)
                {
                    // Shows the message with its stack trace after closing the wait form; rows
                    // already exported stay unmarked but are not committed.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    MessageBox.Show(x.Message + "\n" + x.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                    bEnableEvents = true;
                }
            }
        }
        #endregion

    }
}
