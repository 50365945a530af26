/*
 * Ribbon button handlers that act on the rows checked in TempGridCheckMarkSelection: they preview
 * printed layouts, open or attach the PDF of one record, and export XML or PDF files for many
 * records into a folder the user picks. Every handler runs only while bEnableEvents is true,
 * clears it for the duration of the work and sets it back in a finally block, so a click that
 * arrives mid-run is ignored. Each multi-row handler rebuilds a CLS_gMaestraInfo from the grid
 * columns of each row. It skips rows whose RAZONSOCIALEMISOR holds a "No se encontro" marker and
 * counts them as failures. Before a layout is rendered it inserts a QR code for the record through
 * CLS_QRCodeBAL and deletes it afterwards, and it ends by showing how many files could not be
 * produced.
 */
using System;
using System.Collections;
using System.Data;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.IO;
using System.Diagnostics;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;

using DevExpress.Utils;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using DevExpress.XtraEditors;


namespace AuditaNET.Forms
{
    public partial class xANC110312 : eBookGeneralRibbonForm
    {
        #region VerPrintFormatBarButtonItem_ItemClick()
        /// <summary>
        /// Collects the selected records that have a seal, splits their IDs into a payroll-receipt
        /// list and a general list by ORIGEN, and inserts a QR code for each. It then renders each
        /// non-empty list with its own report through CLS_Report.PerformReport and finally deletes
        /// the QR codes it inserted.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Events are disabled while this handler runs, so a second click during a long print
            // does nothing instead of starting a parallel run over the same selection.
            if (this.bEnableEvents == true)
            {
                try
                {
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    int nErrores = 0;
                    int ErroresPDF = 0;
                    // With no grid or no checked rows nothing happens and no message is shown.
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo Maestra = new CLS_gMaestraInfo();
                        // The first selected row's ORIGEN is checked here; each document is later
                        // printed with the layout that matches its own ORIGEN.
                        Maestra.Origen = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["ORIGEN"].ToString();
                        CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                        CLS_gComprobanteInfo Comprobante = new CLS_gComprobanteInfo();
                        CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                        // The match is exact and case-sensitive after trimming the row value, so
                        // an ORIGEN such as "recibos de nómina" goes to the general comprobante
                        // report.
                        if (string.Equals(Maestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                        { ReportInfo = ReportBAL.GetReport(CurrentSettings.ReportNamegRecibos); }
                        else
                        { ReportInfo = ReportBAL.GetReport(CurrentSettings.ReportNamegComprobante); }
                        // This lookup only fails early when the needed report is missing;
                        // ReportInfo is fetched again for each list before rendering, so its value
                        // here is not what gets printed.
                        if (ReportInfo == null) { throw new Exception("No se ha encontrado el reporte."); }
                        string Ids = string.Empty;
                        string IdsRecibos = string.Empty;
                        string IdsComprobantes = string.Empty;
                        // These locals are shared across loop iterations; nTipoDeCambio and
                        // strVersion are reset on every row by the DBNull branches below, so no
                        // value leaks from one row to the next.
                        int id = 0;
                        double nTipoDeCambio = 0;
                        string strVersion = "";
                        int entero = 0;
                        for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                        {
                            // When ID is not an integer, TryParse leaves id at 0, and a row with
                            // ID 0 falls through every branch below: it is neither printed nor
                            // counted as a failure.
                            int.TryParse(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["ID"].ToString(), out id);
                            Maestra.Origen = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["ORIGEN"].ToString();
                            Maestra.RazonSocialEmisor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RAZONSOCIALEMISOR"].ToString();
                            Maestra.ID = id;
                            Maestra.Total = Convert.ToDouble(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TOTAL"].ToString());
                            if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                            {
                                // A missing exchange rate is passed on as 0 rather than skipping
                                // the row.
                                if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TIPOCAMBIO"] != DBNull.Value)
                                {
                                    nTipoDeCambio = Convert.ToDouble(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TIPOCAMBIO"].ToString());
                                }
                                else { nTipoDeCambio = 0; }
                            }
                            if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                            {
                                // A missing VERSION becomes an empty string for the QR code build.
                                if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["VERSION"] != DBNull.Value)
                                {
                                    strVersion = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["VERSION"].ToString();
                                }
                                else { strVersion = ""; }
                            }
                            Maestra.TipoDeCambio = nTipoDeCambio;
                            Maestra.VersionCFDI = strVersion;
                            Maestra.RFCEmisor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RFCEMISOR"].ToString();
                            Maestra.RFCReceptor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RFCRECEPTOR"].ToString();
                            Maestra.uuid = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["UUID"].ToString();
                            // The search fills RAZONSOCIALEMISOR with these marker texts for rows
                            // it could not match, so such rows have no real record and are counted
                            // as failures without loading anything.
                            if (Maestra.RazonSocialEmisor == "No se encontro el UUID")
                            {
                                nErrores++;
                            }
                            else if (Maestra.RazonSocialEmisor == "No se encontro el RFC")
                            {
                                nErrores++;
                            }
                            else if (Maestra.ID != 0)
                            {
                                // The full comprobante is loaded only to read SelloCFD; a record
                                // that is missing, or present without a seal, is not printed and
                                // is counted in ErroresPDF.
                                Comprobante = CurrentSettings.ComprobanteBAL.GetEntityObject(Maestra.ID);
                                if (Comprobante != null && !String.IsNullOrEmpty(Comprobante.SelloCFD))
                                {

                                    // Ids joins every printable ID with commas, while the two
                                    // lists below split the same IDs by origin. For example, a
                                    // receipt with ID 15 and an invoice with ID 27 give Ids
                                    // "15,27", IdsRecibos "15" and IdsComprobantes "27".
                                    if (string.IsNullOrEmpty(Ids)) { Ids = Maestra.ID.ToString(); }
                                    else { Ids = string.Format("{0},{1}", Ids, Maestra.ID); }
                                    if (string.Equals(Maestra.Origen.Trim(), "Recibos de Nómina".Trim())) { IdsRecibos = string.IsNullOrEmpty(IdsRecibos) ? Maestra.ID.ToString() : string.Format("{0},{1}", IdsRecibos, Maestra.ID); }
                                    else { IdsComprobantes = string.IsNullOrEmpty(IdsComprobantes) ? Maestra.ID.ToString() : string.Format("{0},{1}", IdsComprobantes, Maestra.ID); }
                                    // The QR code is stored against BookId and the record ID
                                    // before any rendering, because the report reads it at print
                                    // time; the final argument 2 is passed as given in every call
                                    // in this class.
                                    QRCodeBAL.BuildAndInsertQRCode(BookId, Maestra.ID, Maestra.Total, Maestra.TipoDeCambio, Maestra.VersionCFDI, Comprobante.SelloCFD, Maestra.RFCEmisor, Maestra.RFCReceptor, Maestra.uuid, 2);
                                }
                                else
                                {
                                    ErroresPDF++;
                                }
                            }
                        }
                        // Marker rows and sealless rows are added together. For example, one
                        // marker row and two sealless rows give 3 and the message "No se puede
                        // visualizar 3 archivos."; a total of 0 shows no message.
                        entero = ((nErrores + ErroresPDF));
                        if (entero == 1) { MessageBox.Show(" No se puede visualizar 1 archivo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                        if (entero > 1) { MessageBox.Show(" No se puede visualizar "+entero+" archivos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                        // When no selected row qualified, no report runs and no QR codes are
                        // deleted, since none were inserted.
                        if (!string.IsNullOrEmpty(Ids))
                        {
                            CLS_Report objCLSReport = new CLS_Report();
                            try
                            {
                            // Receipts are rendered before general comprobantes; each call gets a
                            // one-element ArrayList whose single item is the whole comma-joined ID
                            // list for that report.
                            if (!string.IsNullOrEmpty(IdsRecibos))
                            {
                                ReportInfo = ReportBAL.GetReport(CurrentSettings.ReportNamegRecibos);
                                if (ReportInfo == null) { throw new Exception("No se ha encontrado el reporte."); }
                                objCLSReport.PerformReport(ReportInfo.Id, new ArrayList { IdsRecibos }, 0);
                            }
                            if (!string.IsNullOrEmpty(IdsComprobantes))
                            {
                                ReportInfo = ReportBAL.GetReport(CurrentSettings.ReportNamegComprobante);
                                if (ReportInfo == null) { throw new Exception("No se ha encontrado el reporte."); }
                                objCLSReport.PerformReport(ReportInfo.Id, new ArrayList { IdsComprobantes }, 0);
                            }
                            }
                            finally
                            {
                            // Runs also when PerformReport throws, with the same joined id list
                            // that was used to insert the codes.
                            QRCodeBAL.DeleteQRCode(BookId, Ids);                                                                          
                            }
                        }
                        // The selection is cleared only when everything above succeeded; if an
                        // exception reaches the catch, the rows stay checked so the user can
                        // retry.
                        this.TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    // The stack trace is shown to the user together with the message.
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // Restoring the flag and the cursor here keeps the form usable after any
                    // failure.
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }
        #endregion


        #region VerPDFBarButtonItem_ItemClick()
        /// <summary>
        /// Works on exactly one checked row. When the record has a PDF attachment, it writes the
        /// file to a Temp folder, opens it, waits for the viewer to exit and deletes the file.
        /// Otherwise it offers to attach a PDF chosen from disk and saves the new attachment ID on
        /// the record.
        /// </summary>
        private void VerPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                try
                {
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    // Zero rows and more than one row are both rejected with a message, so the
                    // code below can assume index 0 is the only selection.
                    if (TempGridCheckMarkSelection == null) { throw new Exception("Debe seleccionar al menos un comprobante"); }
                    if (TempGridCheckMarkSelection.SelectedCount == 0) { throw new Exception("Debe seleccionar al menos un comprobante"); }
                    if (TempGridCheckMarkSelection.SelectedCount != 1) { throw new Exception("Solamente se puede seleccionar un comprobante"); }
                    // The selected row's record is loaded by its ID; a row with none (the
                    // search's "not found" rows) yields null and is reported as a missing
                    // comprobante.
                    var Maestra = GetSelectedRecord(0);
                    if (Maestra == null) { throw new Exception("El comprobante no existe"); }
                    // An IdPDF greater than 0 means an attachment row exists; 0 or a negative
                    // value leads to the offer to attach one.
                    if (Maestra.IdPDF > 0)
                    {
                        CLS_FileAttachInfo fileattach = new CLS_FileAttachInfo();
                        // The first instance created above is replaced at once by the loaded
                        // attachment, which is null when it cannot be read.
                        fileattach = new CLS_FileAttach().GetFileAttach(Maestra.IdPDF, true);
                        if (fileattach == null) { throw new Exception("No se puede obtener el archivo adjunto"); }

                        // The file goes under a Temp folder beside the executable, which is
                        // created on first use.
                        var sTempDirectory = Path.Combine(Application.StartupPath, "Temp");
                        if (!Directory.Exists(sTempDirectory)) { Directory.CreateDirectory(sTempDirectory); }
                        // The attachment's own stored FileName is used, so two records with the
                        // same file name share one temporary path.
                        var sFilename = Path.Combine(sTempDirectory,  fileattach.FileName);


                        CLS_FileAccess.WriteFile(sFilename, fileattach.FileData);
                        // The process is started with the file path as its FileName.
                        System.Diagnostics.Process p = new System.Diagnostics.Process()
                        {
                            StartInfo = new ProcessStartInfo()
                            {
                                FileName = sFilename
                            }
                        };
                        // Process.Start returns false when no new process was started, for example
                        // when the file is handed to a viewer that is already running; in that
                        // case the code only sleeps and does not wait.
                        bool bStarted = p.Start();
                        // The UI thread is blocked for three seconds here, for as long as the
                        // viewer stays open, and for three more seconds before deletion. The form
                        // is unresponsive during all of this.
                        System.Threading.Thread.Sleep(3000);
                        if (bStarted) { p.WaitForExit(); }
                        System.Threading.Thread.Sleep(3000);
                        // Any failure to delete, such as the viewer still holding the file, is
                        // swallowed and the file stays in Temp.
                        try
                        {
                            File.Delete(sFilename);
                        }
                        catch
                        {

                        }
                    }
                    else
                    {
                        // Declining, or cancelling the file dialog below, leaves the record
                        // unchanged.
                        var result = System.Windows.Forms.MessageBox.Show("Este documento no tiene un PDF adjunto, ¿desea agregar uno?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk);
                        if (result == System.Windows.Forms.DialogResult.Yes)
                        {
                            OpenFileDialog openFileDialog1 = new OpenFileDialog();
                            openFileDialog1.Filter = "Pdf files (*.pdf)|*.pdf";
                            openFileDialog1.RestoreDirectory = true;

                            if (openFileDialog1.ShowDialog() == DialogResult.OK)
                            {
                                CLS_FileAttachInfo oFile = new CLS_FileAttachInfo();
                                CLS_FileAttach oFileAttachBAL = new CLS_FileAttach();
                                // The attachment layer is given the system connection string from
                                // the global configuration before it saves.
                                oFileAttachBAL.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                                oFile.AttachDate = DateTime.Today;
                                // The attachment is linked to the record through IdSec with the
                                // program tag "GuardataPDF".
                                oFile.IdSec = Maestra.ID;
                                oFile.ProgramSec = "GuardataPDF";
                                // The stored name is Serie followed by Folio, for example Serie
                                // "A" and Folio "123" give "A123.pdf", whatever the chosen file
                                // was called.
                                oFile.FileName = string.Format("{0}{1}.pdf", Maestra.Serie, Maestra.Folio);
                                oFile.FileData = System.IO.File.ReadAllBytes(openFileDialog1.FileName);
                                oFile.ContentType = "PDF";
                                // Save returns the new attachment ID; writing it into IdPDF and
                                // saving the record means the next click on this button opens the
                                // attachment instead of asking again.
                                var fileId = oFileAttachBAL.Save(oFile);
                                Maestra.IdPDF = fileId;
                                CurrentSettings.m_gMaestraBAL.Save(Maestra);
                            }
                        }                        
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }
        #endregion





        #region DownloadXMLbarButtonItem_ItemClick()
        /// <summary>
        /// Writes the generic XML of each selected record to a folder the user chooses. The file
        /// names come from GetMaestraOutputFileName with the configured OutputNameFormat, and a
        /// wait form reports progress. A row is counted as a failure when it is a marker row or has
        /// no XML.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                try
                {
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    string sErrorMessage = "";

                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            // The wait form is shown before the folder dialog, so it stays visible
                            // while the user picks the folder.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                            }
                            splashScreenManager1.SetWaitFormDescription("Iniciando la exportacion...");
                            FolderBrowserDialog FolderBrowserDialog = new FolderBrowserDialog();
                            string OutputPath = "";
                            // Only for this exact license serial does the folder dialog start at
                            // the user profile; every other serial uses the dialog's default root.
                            if (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial == "XXXX-XXXX-XXXX-0000")
                            {  FolderBrowserDialog.RootFolder = Environment.SpecialFolder.UserProfile; }
                            // The dialog result is not checked; cancelling leaves SelectedPath
                            // empty, which skips the export with no message, and the finally block
                            // closes the wait form.
                            FolderBrowserDialog.ShowDialog();
                            OutputPath = FolderBrowserDialog.SelectedPath;
                            string EnvioValue = ((((DevExpress.XtraEditors.ComboBoxEdit)(this.BusquedaPorcomboBoxEdit)).Text));
                            int errores=0;
                            int ErroresPDF = 0;
                            double nTipoDeCambio=0;
                            string strVersion = "";
                            int entero=0;
                            if (!string.IsNullOrEmpty(OutputPath))
                            {
                                for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                                {
                                    // id is declared inside the loop here, so each row starts from
                                    // 0 before TryParse.
                                    int id = 0;
                                    int.TryParse(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["ID"].ToString(), out id);

                                    CLS_gMaestraInfo Maestra = new CLS_gMaestraInfo();
                                    Maestra.Origen = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["ORIGEN"].ToString();
                                    Maestra.RazonSocialEmisor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RAZONSOCIALEMISOR"].ToString();
                                    Maestra.ID = id;
                                    // As in the print handler, a DBNull TOTAL throws here and
                                    // aborts the export of all remaining rows.
                                    Maestra.Total = Convert.ToDouble(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TOTAL"].ToString());
                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TIPOCAMBIO"] != DBNull.Value)
                                        {
                                            nTipoDeCambio = Convert.ToDouble(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TIPOCAMBIO"].ToString());
                                        }
                                        else { nTipoDeCambio = 0; }
                                    }
                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["VERSION"] != DBNull.Value)
                                        {
                                            strVersion = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["VERSION"].ToString();
                                        }
                                        else { strVersion = ""; }
                                    }
                                    Maestra.TipoDeCambio = nTipoDeCambio;
                                    Maestra.VersionCFDI = strVersion;
                                    Maestra.RFCEmisor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RFCEMISOR"].ToString();
                                    Maestra.RFCReceptor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RFCRECEPTOR"].ToString();
                                    Maestra.uuid = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["UUID"].ToString();

                                    if (Maestra != null)
                                    {
                                        // Marker rows from the search are counted as failures and
                                        // get no file.
                                        if (Maestra.RazonSocialEmisor == "No se encontro el UUID")
                                        {
                                            errores++;
                                        }
                                        else if (Maestra.RazonSocialEmisor == "No se encontro el RFC")
                                        {
                                            errores++;
                                        }
                                        else if(Maestra.ID != 0)
                                        {
                                            try
                                            {
                                                // The caption uses the zero-based row index, so the
                                                // first of 5 rows shows "Exportando [0 de 5]" and
                                                // the last shows "Exportando [4 de 5]".
                                                splashScreenManager1.SetWaitFormCaption(string.Format("Exportando [{0} de {1}]", row, TempGridCheckMarkSelection.SelectedCount));
                                                splashScreenManager1.SetWaitFormDescription(string.Format("Exportando [{0}] ...", Maestra.uuid));
                                                // The XML is looked up by UUID, not by record ID.
                                                string strGenericXML = CurrentSettings.m_gMaestraBAL.GetGenericXML(Maestra.uuid);                                            
                                                if (!string.IsNullOrEmpty(strGenericXML))
                                                {
                                                    // Whitespace between a closing and an opening angle
                                                    // bracket is removed, so ">\n    <" becomes "><".
                                                    // Whitespace-only text between tags is dropped as
                                                    // well, while text that holds other characters keeps
                                                    // its spaces.
                                                    strGenericXML = Regex.Replace(strGenericXML, @">\s+<", "><");
                                                    // StreamWriter with a path creates the file or
                                                    // overwrites an existing one of the same name, and
                                                    // writes UTF-8 without a byte order mark.
                                                    using (StreamWriter sw = new StreamWriter(Path.Combine(OutputPath, string.Format("{0}.xml", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(Maestra, CurrentSettings.OutputNameFormat)))))
                                                    {
                                                        sw.Write(strGenericXML);
                                                        sw.Close();
                                                    }
                                                }
                                                // An empty or missing XML writes no file and counts
                                                // as one failure.
                                                if (string.IsNullOrEmpty(strGenericXML))
                                                {
                                                    errores++;
                                                }
                                            }
                                            catch (Exception Ex)
                                            {
                                                // A failure on one row does not stop the loop. Only
                                                // the last failing row's message is kept, and rows
                                                // that failed this way are not added to errores.
                                                sErrorMessage = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1} {2}", Maestra.uuid, Ex.Message, Ex.StackTrace);                                                
                                            }                                                                                      
                                        }
                                    }
                                }

                                // When any row threw, the collected message is raised after the
                                // loop, so the summary below is skipped and the catch shows that
                                // text instead.
                                if (!string.IsNullOrEmpty(sErrorMessage)) { throw new Exception(sErrorMessage); }

                                if (splashScreenManager1.IsSplashFormVisible) { splashScreenManager1.CloseWaitForm(); }
                                
                                // ErroresPDF is never increased in this handler, so the total
                                // equals errores; for example, 2 failures give "No se descargaron
                                // 2 archivos".
                                entero = ((errores + ErroresPDF));
                                if (entero == 1) { MessageBox.Show("Descarga completada, No se descargo 1 archivo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                                if (entero > 1) { MessageBox.Show("Descarga completada, No se descargaron " + entero + " archivos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                                if (entero == 0) { MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Unlike the other handlers, only the message is shown here, without the stack
                    // trace.
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    // The wait form is closed on every exit path, including a cancelled folder
                    // dialog and a thrown error.
                    if (splashScreenManager1.IsSplashFormVisible) { splashScreenManager1.CloseWaitForm(); }
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }

        }
        #endregion


        /// <summary>
        /// Writes a PDF for each selected record into a chosen folder. A record with a stored
        /// attachment (IdPDF above 0) gets that file copied out. Otherwise the record is rendered
        /// to PDF with the receipt or comprobante Crystal report, chosen by ORIGEN. The QR code is
        /// inserted before either path and deleted by ID afterwards.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.bEnableEvents == true)
            {
                try
                {
                    this.bEnableEvents = false;
                    // This sets the application-wide current cursor rather than the form's Cursor;
                    // the finally block resets the form's Cursor.
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                    string sErrorMessage = "";
                    int errores=0,ErroresPDF=0;
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            var Maestra = new CLS_gMaestraInfo();
                            string OutputPath = "";
                            FolderBrowserDialog FolderBrowserDialog = new FolderBrowserDialog();
                            // Here the folder is chosen before the wait form appears, and an empty
                            // path (for example after cancelling) skips the whole export.
                            FolderBrowserDialog.ShowDialog();
                            OutputPath = FolderBrowserDialog.SelectedPath;
                            if (!string.IsNullOrEmpty(OutputPath))
                            {
                                if (!splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.ShowWaitForm();
                                    splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                    splashScreenManager1.SetWaitFormDescription("...");
                                }

                                // Both reports are looked up and loaded once before the loop and
                                // reused for every row; if either lookup returns null, reading its
                                // Id throws and nothing is exported.
                                CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
                                CLS_ReportInfo ReportInfo = ReportBAL.GetReport(CurrentSettings.ReportNamegComprobante);
                                CLS_ReportInfo ReportInfoPago = ReportBAL.GetReport(CurrentSettings.ReportNamegRecibos);
                                string sRPTFilePathPago = ReportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ReportInfoPago.Id);
                                string sRPTFilePathCFD = ReportBAL.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), ReportInfo.Id);
                                ReportDocument rptFormato1 = CLS_Report.LoadRPT(sRPTFilePathPago);
                                ReportDocument rptFormato2 = CLS_Report.LoadRPT(sRPTFilePathCFD);
                                // These values carry over between rows but are reassigned on each
                                // row, with the DBNull branches resetting them to 0 or an empty
                                // string.
                                int id = 0;
                                double nTipoDeCambio = 0;
                                int idPDF = 0;
                                string strvarserie = "";
                                string strvarfolio = "";
                                string strVersion = "";
                                try
                                {
                                for (int row = 0; row < TempGridCheckMarkSelection.SelectedCount; row++)
                                {
                                    int.TryParse(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["ID"].ToString(), out id);

                                    // Progress is shown one-based, for example "1 de 5" for the
                                    // first row.
                                    splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", row + 1, TempGridCheckMarkSelection.SelectedCount));
                                    Maestra = new CLS_gMaestraInfo();
                                    Maestra.Origen = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["ORIGEN"].ToString();
                                    Maestra.RazonSocialEmisor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RAZONSOCIALEMISOR"].ToString();
                                    Maestra.ID = id;
                                    Maestra.Total = Convert.ToDouble(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TOTAL"].ToString());
                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TIPOCAMBIO"] != DBNull.Value)
                                        {
                                            nTipoDeCambio = Convert.ToDouble(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["TIPOCAMBIO"].ToString());
                                        }
                                        else { nTipoDeCambio = 0; }
                                    }
                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["VERSION"] != DBNull.Value)
                                        {
                                            strVersion = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["VERSION"].ToString();
                                        }
                                        else { strVersion = ""; }
                                    }
                                    Maestra.TipoDeCambio = nTipoDeCambio;
                                    Maestra.VersionCFDI = strVersion;
                                    Maestra.RFCEmisor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RFCEMISOR"].ToString();
                                    Maestra.RFCReceptor = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["RFCRECEPTOR"].ToString();
                                    Maestra.uuid = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["UUID"].ToString();

                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        // A DBNull IDPDF is treated as 0, which sends the row to
                                        // report rendering instead of the stored attachment.
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["IDPDF"] != DBNull.Value)
                                        {
                                            idPDF = Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["IDPDF"].ToString());
                                        }
                                        else { idPDF = 0; }
                                    }

                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["SERIE"] != DBNull.Value)
                                        {
                                            strvarserie = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["SERIE"].ToString();
                                        }
                                        else { strvarserie = ""; }
                                    }
                                    if (TempGridCheckMarkSelection.GetSelectedRow(row) != null)
                                    {
                                        if (((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["FOLIO"] != DBNull.Value)
                                        {
                                            strvarfolio = ((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(row)).Row["FOLIO"].ToString();
                                        }
                                        else { strvarfolio = ""; }
                                    }
                                    Maestra.IdPDF = idPDF;
                                    Maestra.Serie = strvarserie;
                                    Maestra.Folio = strvarfolio;
                                    // The output name comes from the configured format plus
                                    // ".PDF"; a record whose name matches an existing file in the
                                    // folder overwrites it.
                                    var sFilename = string.Format("{0}.PDF", CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(Maestra, CurrentSettings.OutputNameFormat));
                                    string strFilePath = Path.Combine(OutputPath, sFilename);
                                    CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                                    CLS_gComprobanteInfo Comprobante = new CLS_gComprobanteInfo();
                                    // Marker rows are counted in errores, while problems with the
                                    // record itself are counted in ErroresPDF below.
                                    if (Maestra.RazonSocialEmisor == "No se encontro el RFC")
                                    {
                                        errores++;
                                    }

                                    else if (Maestra.RazonSocialEmisor == "No se encontro el UUID")
                                    {
                                        errores++;
                                    }

                                    else if(Maestra.ID != 0)
                                    {
                                        // A record that cannot be loaded counts as a PDF failure.
                                        Comprobante = CurrentSettings.ComprobanteBAL.GetEntityObject(Maestra.ID);
                                        if (Comprobante != null)
                                        {
                                            if (!String.IsNullOrEmpty(Comprobante.SelloCFD))
                                            {
                                                if (Comprobante != null)
                                                {
                                                    // The QR code is inserted even when the stored
                                                    // attachment is copied, and is removed after the
                                                    // file is written.
                                                    QRCodeBAL.BuildAndInsertQRCode(BookId, Maestra.ID, Maestra.Total, Maestra.TipoDeCambio, Maestra.VersionCFDI, Comprobante.SelloCFD, Maestra.RFCEmisor, Maestra.RFCReceptor, Maestra.uuid, 2);
                                                }
                                                if (Maestra.IdPDF > 0)
                                                {
                                                    CLS_FileAttachInfo OFile = new CLS_FileAttachInfo();
                                                    OFile = new CLS_FileAttach().GetFileAttach(Maestra.IdPDF, true);
                                                    // An attachment that cannot be loaded, or that has
                                                    // Id 0, writes no file and is counted as a PDF
                                                    // failure.
                                                    if (OFile != null && OFile.Id > 0)
                                                    {
                                                        // The attachment bytes are written unchanged to the
                                                        // chosen path, and a log entry named after Serie and
                                                        // Folio is pushed for the download.
                                                        CLS_FileAccess.WriteFile(strFilePath, OFile.FileData);
                                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", Maestra.Serie, Maestra.Folio), "", 0, "Descarga OK", Maestra.Origen, "");
                                                    }
                                                    else { ErroresPDF++; }
                                                }
                                                else
                                                {
                                                    ReportDocument rptFormato;
                                                    // The same exact, case-sensitive ORIGEN match as in
                                                    // the print handler picks the receipt layout, and
                                                    // every other origin uses the comprobante layout.
                                                    if (string.Equals(Maestra.Origen.Trim(), "Recibos de Nómina".Trim()))
                                                    { rptFormato = rptFormato1; }
                                                    else { rptFormato = rptFormato2; }
                                                    // The reused report gets only this record's ID as
                                                    // its @gMaestraIds parameter before each export, so
                                                    // one loaded document serves every row in turn.
                                                    rptFormato.SetParameterValue("@gMaestraIds", Maestra.ID.ToString());
                                                    // Crystal writes the rendered PDF straight to the
                                                    // output path.
                                                    rptFormato.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, strFilePath);
                                                }
                                                // The QR code is removed by the single record ID
                                                // here, unlike the print handler, which removes its
                                                // codes by the joined list.
                                                QRCodeBAL.DeleteQRCode(BookId, Maestra.ID);                                                                                                
                                            }
                                            else if (String.IsNullOrEmpty(Comprobante.SelloCFD))
                                            {
                                                ErroresPDF++;
                                            }

                                        }
                                        else
                                        {
                                            ErroresPDF++;
                                        }
                                    }                                   

                                }
                                }
                                finally
                                {
                                // The reports are closed whenever the loop ends, including when an
                                // exception inside the loop goes on to the catch.
                                rptFormato1.Close();
                                rptFormato1.Dispose();
                                rptFormato1 = null;
                                rptFormato2.Close();
                                rptFormato2.Dispose();
                                rptFormato2 = null;
                                }


                                if (splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.CloseWaitForm();
                                }

                                if (!String.IsNullOrEmpty(sErrorMessage)) { throw new Exception(sErrorMessage); }

                                // Both counters are added for the summary; for example, 1 marker
                                // row and 2 records without a seal give "No se descargaron 3
                                // archivos".
                                var entero = ((errores + ErroresPDF));
                                if (entero == 1) { MessageBox.Show("Descarga completada, No se descargo 1 archivo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                                if (entero > 1) { MessageBox.Show("Descarga completada, No se descargaron " + entero + " archivos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }
                                if (entero == 0) { MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); }                                
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any failure, including a report that cannot load, ends the run with the
                    // message and stack trace.
                    MessageBox.Show(ex.Message + "\n" + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // The selection is cleared on every exit here, unlike the print handler, which
                    // keeps it after an error; the null-conditional call covers a grid that was
                    // never created.
                    this.TempGridCheckMarkSelection?.ClearSelection();
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    // The wait form is closed even when the export stopped on an exception.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }       
    }

}
