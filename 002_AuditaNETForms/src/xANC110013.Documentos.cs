/*
 * Handles the ribbon buttons of the form's document list. Each button acts on the rows checked in
 * TempGridCheckMarkSelection, each one read as a CLS_gMaestraInfo record. The buttons build a
 * group, open reports, hand a record to another session, view or download XML, cancellation
 * acknowledgments and PDFs, or attach a PDF. Most handlers follow one pattern: check
 * bEnableEvents, lower it and show the wait cursor, do the work inside try, show any exception in
 * a message box, then restore the flag and cursor in finally. Several handlers also clear the
 * checked rows at the end. The print and PDF-export paths insert QR rows keyed by a book number
 * before a report runs and delete them afterwards.
 */
namespace AuditaNET.Forms
{
    using AuditaNET.Controls;
    using AuditaNET.Forms.Clasificaciones;
    using AuditaNET.Forms.Grupos;
    using DevExpress.Utils;
    using DevExpress.XtraBars;
    using DevExpress.XtraEditors;
    using DevExpress.XtraGrid.Views.Grid;
    using DevExpress.XtraLayout;
    using DevExpress.XtraSplashScreen;
    using LORVAVEX.MINETRA.CoreFoundation.eBook;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.MINETRA.WinForms.Common;
    using LORVAVEX.MINETRA.WinForms.eBook;
    using static LORVAVEX.EVRERA.GLOBAL;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Windows.Forms;

    public partial class xANC110013 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Collects the checked rows and opens xANC300010 as a modal dialog to build a group from
        /// them. The dialog also gets the satellite, the settings and the period from the month
        /// combo and year spin edit. A missing selection object and zero checked rows raise the
        /// same message, which the catch shows as an information box.
        /// </summary>
        private void CrearGrupoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // bEnableEvents works as a reentrancy guard. A click that arrives while it is
                // false does nothing and shows no message.
                if (this.bEnableEvents)
                {
                    this.bEnableEvents = false;
                    base.Cursor = Cursors.WaitCursor;
                    if (this.TempGridCheckMarkSelection == null)
                        throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");

                    if (this.TempGridCheckMarkSelection.SelectedCount <= 0)
                        throw new Exception("Debe seleccionar al menos un Comprobante para hacer el Grupo.");

                    // GetSelectedRow is cast with "as", so a row of another type adds null to the
                    // list. The loop still adds exactly SelectedCount entries.
                    List<CLS_gMaestraInfo> list = new List<CLS_gMaestraInfo>();
                    for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        list.Add(this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);

                    // SelectedCount is greater than zero at this point and the loop adds one entry
                    // per checked row, so this test only fails if the count changes in between.
                    if (list.Count > 0)
                    {
                        new xANC300010() 
                        { 
                            // SelectedIndex is zero-based, so MesProceso is the calendar month:
                            // index 0 gives 1 and index 11 gives 12. Convert.ToInt32 turns a null
                            // EditValue into 0.
                            CurrentSatellite = (xANC110012.SatelliteType)CurrentSatellite, 
                            CurrentSettings = CurrentSettings, 
                            gMaestraList = list, 
                            MesProceso = this.MonthComboBoxEdit.SelectedIndex + 1, 
                            AnioProceso = Convert.ToInt32(this.AnioSpinEdit.EditValue) 
                        }.ShowDialog();

                        // The checks are cleared only after the dialog closes normally. When an
                        // exception is thrown, the selection stays as it was.
                        this.TempGridCheckMarkSelection.ClearSelection();
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is shown here. Most other handlers in this class also append
                // the stack trace.
                MessageBox.Show(ex.Message, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                // Runs on every exit from the try, including the thrown validation messages, so
                // the guard and cursor are always restored.
                this.bEnableEvents = true;
                base.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Opens the group report form, but only when the grouping control lists exactly one group
        /// id. With none or several ids the handler does nothing visible. The group is loaded
        /// through AgrupacionesBAL, and its id and name go to xANC320010 with the configuration
        /// buttons hidden and the same month and year conversion as the group builder.
        /// </summary>
        private void ReportesBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    base.Cursor = Cursors.WaitCursor;
                    if (this.ctrL_GeneralAgrupacion1.AgrupacionIdList != null && this.ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 1)
                    {
                        CLS_AgrupacionesInfo gAgrupacionInfo = CurrentSettings.AgrupacionesBAL
                            .GetEntityObjects(this.ctrL_GeneralAgrupacion1.AgrupacionIdList[0]);

                        using (var item = new xANC320010
                        {
                            AgrupacionId = gAgrupacionInfo.Id,
                            GroupName = gAgrupacionInfo.Nombre,
                            ShowConfigurationButtons = false,
                            Anio = Convert.ToInt32(this.AnioSpinEdit.EditValue),
                            Mes = this.MonthComboBoxEdit.SelectedIndex + 1
                        })
                        {
                            // Any satellite other than AuditaNET gets the program name "Guardata".
                            item._ProgramName = this.CurrentSatellite == SatelliteType.AuditaNET ? "AuditaNET" : "Guardata";
                            item.ShowDialog(this);
                            // The checks are cleared and loadActualDate is called only after the
                            // modal report form returns, so the selection is intact while that
                            // form is open.
                            this.TempGridCheckMarkSelection.ClearSelection();
                            loadActualDate();
                        }
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    // The stack trace is appended directly after the message, with no separator.
                    MessageBox.Show(exception.Message + exception.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // Only this handler clears the program message in its finally block.
                    base.SetProgramMessage("");
                    base.Cursor = Cursors.Default;
                    this.bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Passes one checked record to another session, or refreshes the search. With more than
        /// one row checked it warns and stops. With a positive SesionId and a CLS_gMaestraInfo row,
        /// it writes four session variables and closes the form. In every other case with at least
        /// one row checked, it clicks the search button.
        /// </summary>
        private void SelectSINFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                // The guard was just found true, so negating it here sets it to false.
                this.bEnableEvents = !this.bEnableEvents;
                base.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        if (this.TempGridCheckMarkSelection.SelectedCount > 1)
                        {
                            MessageBox.Show("Solo se puede seleccionar un XML, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            // Returning from inside the try still runs the finally block, so the
                            // guard and cursor are restored.
                            return;
                        }
                        if (this.SesionId > 0)
                        {
                            if (TempGridCheckMarkSelection.GetSelectedRow(0) is CLS_gMaestraInfo gMaestraInfo)
                            {
                                // The variables are scoped by the session id as text and written
                                // through the stringConexionSINF connection. They are only written
                                // when SesionId is above zero.
                                CLS_SESS_VARS cls_sess_vars = new CLS_SESS_VARS(this.SesionId.ToString())
                                {
                                    ConnectionString = this.stringConexionSINF
                                };
                                // Every value is stored as a string: ID and Total are converted
                                // with ToString, while RFCEmisor and uuid are passed as they are.
                                cls_sess_vars.putVar("ID_FIELD", gMaestraInfo.ID.ToString());
                                cls_sess_vars.putVar("RFCEmisor_FIELD", gMaestraInfo.RFCEmisor);
                                cls_sess_vars.putVar("UUID_FIELD", gMaestraInfo.uuid);
                                cls_sess_vars.putVar("TOTAL_FIELD", gMaestraInfo.Total.ToString());
                                // The form closes right after the variables are written, and the
                                // return skips the search refresh below.
                                base.Close();
                                return;
                            }
                        }
                        // The flag is raised only for the PerformClick call and then lowered
                        // again, leaving the finally block as the place that finally restores it.
                        this.bEnableEvents = true;
                        this.SearchSimpleButton.PerformClick();
                        this.bEnableEvents = false;
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Shows the XML of exactly one checked record. The XML is fetched by uuid through
        /// GetGenericXML and stored in the record's XML property before the record goes to the
        /// xANV100010 viewer. Zero rows and several rows both end in the same message.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                base.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount == 1))
                    {
                        using (xANV100010 xanv = new xANV100010())
                        {
                            CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            gMaestraInfo.XML = CurrentSettings.m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                            // IsNullOrEmpty rejects null and "", and the trimmed case-insensitive
                            // comparison also rejects whitespace-only content. For example, "
                            // \r\n" trims to "" and is refused.
                            if (string.IsNullOrEmpty(gMaestraInfo.XML) || (string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0))
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }
                            // The viewer gets the record object itself, with XML now holding the
                            // fetched document.
                            xanv.gMaestraInfo = gMaestraInfo;
                            xanv.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                    // The null-conditional call is needed because this block also runs when the
                    // selection object was null.
                    this.TempGridCheckMarkSelection?.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Shows a record's cancellation acknowledgment in the same viewer used for XML. The record
        /// must be marked Cancelado and must have a non-empty AcuseCancelado. Otherwise a message
        /// explains which condition failed.
        /// </summary>
        private void VerACBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                base.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount == 1))
                    {
                        // The viewer is created before the checks. The using block disposes it
                        // even when a check throws.
                        using (xANV100010 xanv = new xANV100010())
                        {
                            CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            if (!gMaestraInfo.Cancelado)
                            {
                                throw new Exception("Este comprobante no está cancelado");
                            }
                            string acuseCancelado = gMaestraInfo.AcuseCancelado;
                            if (string.IsNullOrEmpty(acuseCancelado))
                            {
                                throw new Exception("Este comprobante no tiene Acuse de Cancelación");
                            }
                            // The acknowledgment replaces the value in the record's XML property,
                            // because the viewer displays whatever XML holds.
                            gMaestraInfo.XML = acuseCancelado;
                            xanv.gMaestraInfo = gMaestraInfo;
                            xanv.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                    // The checks are cleared on both success and failure.
                    this.TempGridCheckMarkSelection?.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Prints the checked records with a single report. The first row's Origen chooses the
        /// report: "Recibos de Nómina" uses ReportNamegRecibos and anything else uses
        /// ReportNamegComprobante. That choice applies to every checked row, even when later rows
        /// have a different Origen. The loop joins all IDs into one list and inserts a QR row for
        /// each record that has a comprobante entity. The report then runs once for the whole list.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                bEnableEvents = false;
                base.Cursor = Cursors.WaitCursor;
                try
                {
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                        CLS_ReportBAL cls_bal = new CLS_ReportBAL();
                        // The comparison is ordinal and case-sensitive after trimming Origen. "
                        // Recibos de Nómina " matches, while "recibos de nómina" does not. A null
                        // Origen throws, and the catch shows the error.
                        if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                        {
                            this.ReportInfo = cls_bal.GetReport(this.CurrentSettings.ReportNamegRecibos);
                        }
                        else
                        {
                            this.ReportInfo = cls_bal.GetReport(this.CurrentSettings.ReportNamegComprobante);
                        }
                        // A missing report stops the handler before any QR rows are inserted.
                        if (this.ReportInfo == null)
                        {
                            throw new Exception("No se ha encontrado el reporte.");
                        }
                        ArrayList list = new ArrayList();
                        string listaIds = string.Empty;
                        CLS_QRCodeBAL cls_codebal = new CLS_QRCodeBAL();
                        // AuditaNET uses 99 and any other satellite uses 98. The same value goes
                        // to both BuildAndInsertQRCode and DeleteQRCode, so the delete removes
                        // exactly the rows inserted here.
                        int bookId = (this.CurrentSatellite == SatelliteType.AuditaNET) ? 99 : 98;
                        for (int j = 0; j < this.TempGridCheckMarkSelection.SelectedCount; j++)
                        {
                            gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(j) as CLS_gMaestraInfo;
                            // Builds the comma-separated ID list. For IDs 15, 22 and 40 it goes
                            // "15", then "15,22", then "15,22,40".
                            if (string.IsNullOrEmpty(listaIds))
                            {
                                listaIds = gMaestraInfo.ID.ToString();
                            }
                            else
                            {
                                listaIds = $"{listaIds},{gMaestraInfo.ID}";
                            }
                            CLS_gComprobanteInfo entityObject = this.CurrentSettings.ComprobanteBAL.GetEntityObject(gMaestraInfo.ID);
                            // A record without a comprobante entity gets no QR row but still
                            // appears in listaIds, so the report receives it.
                            if (entityObject != null)
                            {
                                cls_codebal.BuildAndInsertQRCode(bookId, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, entityObject.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, 2);
                            }
                        }
                        // The ArrayList holds a single element, the whole joined string, not one
                        // element per ID.
                        list.Add(listaIds);
                        try
                        {
                            new CLS_Report
                            {
                                connectionString = CONFIG.SystemConnectionString
                            }.PerformReport(this.ReportInfo.Id, list, 0);
                        }
                        finally
                        {
                            // The QR rows are removed only after the report has run, because the
                            // report reads them. They are removed even if PerformReport throws.
                            cls_codebal.DeleteQRCode(bookId, listaIds);
                        }
                        // The checks are cleared only when the report ran without an exception.
                        this.TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Opens the PDF attached to exactly one checked record, or offers to attach one if the
        /// record has none. An existing PDF is written to a Temp folder under the startup path and
        /// opened. The handler waits for the process to exit, pauses three seconds, then tries to
        /// delete the file. Without an attachment, the user may pick a .pdf file, which is saved as
        /// a new attachment and linked to the record.
        /// </summary>
        private void VerPDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                base.Cursor = Cursors.WaitCursor;

                try
                {
                    if (this.TempGridCheckMarkSelection == null)
                    {
                        throw new Exception("Debe seleccionar al menos un comprobante");
                    }

                    if (this.TempGridCheckMarkSelection.SelectedCount == 0)
                    {
                        throw new Exception("Debe seleccionar al menos un comprobante");
                    }

                    if (this.TempGridCheckMarkSelection.SelectedCount != 1)
                    {
                        throw new Exception("Solamente se puede seleccionar un comprobante");
                    }
                    CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;

                    if (gMaestraInfo == null)
                    {
                        throw new Exception("El comprobante no existe");
                    }

                    // A positive IdPDF means an attachment is linked. Zero or a negative value
                    // leads to the offer to add one.
                    if (gMaestraInfo.IdPDF > 0)
                    {
                        CLS_FileAttachInfo fa = new CLS_FileAttachInfo();
                        fa = new CLS_FileAttach().GetFileAttach(gMaestraInfo.IdPDF, true);
                        if (fa != null)
                        {
                            // The Temp folder is created on demand the first time a PDF is opened.
                            string t = System.IO.Path.Combine(Application.StartupPath, "Temp");
                            if (!System.IO.Directory.Exists(t))
                            {
                                System.IO.Directory.CreateDirectory(t);
                            }
                            string tempPDF_FileName = System.IO.Path.Combine(t, fa.FileName);
                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(tempPDF_FileName, fa.FileData);
                            // The PDF path itself is the process file name, so it opens in
                            // whatever the system starts for that file.
                            using (Process process = new Process())
                            {
                                process.StartInfo.FileName = tempPDF_FileName;
                                process.Start();
                                try
                                {
                                    // WaitForExit can throw when Start does not leave a process
                                    // attached to this object. That error is ignored so the
                                    // cleanup below still runs.
                                    process.WaitForExit();
                                }
                                catch { }
                                // The three-second pause comes before the delete attempt, giving
                                // the viewer time to finish with the file.
                                System.Threading.Thread.Sleep(3000);
                            }
                            try
                            {
                                // A failed delete is ignored, so a file still in use stays in the
                                // Temp folder.
                                System.IO.File.Delete(tempPDF_FileName);
                            }
                            catch { }
                        }
                        else
                        {
                            throw new Exception("No se puede obtener el archivo adjunto");
                        }
                    }
                    else
                    {
                        if (MessageBox.Show("Este documento no tiene un PDF adjunto, ¿desea agregar uno?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                        {
                            // Cancelling either the Yes/No question or the file dialog leaves the
                            // record unchanged.
                            OpenFileDialog openFileDialog = new OpenFileDialog();
                            openFileDialog.Filter = "Pdf files (*.pdf)|*.pdf";
                            openFileDialog.RestoreDirectory = true;
                            if (openFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                            {
                                CLS_FileAttachInfo pdfInfo = new CLS_FileAttachInfo();
                                CLS_FileAttach bal = new CLS_FileAttach();
                                bal.ConnectionString = CONFIG.SystemConnectionString;
                                pdfInfo.AttachDate = DateTime.Today;
                                pdfInfo.IdSec = gMaestraInfo.ID;
                                pdfInfo.ProgramSec = "GuardataPDF";
                                // The stored name is Serie followed by Folio: Serie "A" and Folio
                                // "123" give "A123.pdf". The name does not depend on the name of
                                // the picked file.
                                pdfInfo.FileName = $"{gMaestraInfo.Serie}{gMaestraInfo.Folio}.pdf";
                                pdfInfo.FileData = System.IO.File.ReadAllBytes(openFileDialog.FileName);
                                pdfInfo.ContentType = "PDF";
                                // The attachment is saved first because its returned id must be
                                // written to the record. Only after that is the record saved
                                // through m_gMaestraBAL.
                                int idPdf = bal.Save(pdfInfo);
                                gMaestraInfo.IdPDF = idPdf;
                                CurrentSettings.m_gMaestraBAL.Save(gMaestraInfo);
                            }
                        }
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + Environment.NewLine + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // Here the checks are cleared on every path, including cancellation and
                    // errors.
                    TempGridCheckMarkSelection?.ClearSelection();
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Exports the XML of each checked record into a folder the user picks. A wait form reports
        /// progress during the export. Each document is fetched by uuid, the whitespace between
        /// tags is removed, and the result is written under the name built by
        /// GetMaestraOutputFileName plus ".xml". A failing row does not stop the loop. After the
        /// loop, any recorded error is thrown instead of showing the success message.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                base.Cursor = Cursors.WaitCursor;
                try
                {
                    string mensajeError = "";
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        // The wait form is opened before the folder dialog. Its visibility is
                        // checked before every show and close in this handler.
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {

                            splashScreenManager1.ShowWaitForm();
                        }
                        this.splashScreenManager1.SetWaitFormDescription("Iniciando la exportacion...");
                        string downloadPath = "";
                        FolderBrowserDialog folderBrowser = new FolderBrowserDialog();
                        // Only when the license serial equals this fixed value does the folder
                        // browser start at the user profile. Otherwise it uses its default root.
                        if (CONFIG.LicenseSerial == "XXXX-XXXX-XXXX-0000")
                        {
                            folderBrowser.RootFolder = Environment.SpecialFolder.UserProfile;
                        }
                        folderBrowser.ShowDialog();
                        downloadPath = folderBrowser.SelectedPath;
                        // Cancelling the folder dialog leaves SelectedPath empty, so nothing is
                        // written and no message appears. The finally block still closes the wait
                        // form.
                        if (!string.IsNullOrEmpty(downloadPath))
                        {
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                if (gMaestraInfo != null)
                                {
                                    try
                                    {
                                        this.splashScreenManager1.SetWaitFormCaption($"Exportando [{i + 1} de {TempGridCheckMarkSelection.SelectedCount}]");
                                        this.splashScreenManager1.SetWaitFormDescription($"Exportando [{gMaestraInfo.uuid}] ...");
                                        string replacedXML = "";
                                        replacedXML = CurrentSettings.m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);
                                        // Removes whitespace between a closing '>' and the next
                                        // '<'. For example, "<a>\r\n  <b/>" becomes "<a><b/>", and
                                        // "<x> </x>" becomes "<x></x>".
                                        replacedXML = System.Text.RegularExpressions.Regex.Replace(replacedXML, @">\s+<", "><");
                                        string file_name = this.CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, this.CurrentSettings.OutputNameFormat) + ".xml";
                                        // StreamWriter with a path replaces any existing file of
                                        // that name and writes UTF-8 without a byte order mark.
                                        using (StreamWriter sw = new StreamWriter(Path.Combine(downloadPath, file_name)))
                                        {
                                            sw.Write(replacedXML);
                                            sw.Close();
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        // Each failure overwrites mensajeError, so with several
                                        // failing rows only the last one is reported. The same
                                        // text is used for any exception, with its message and
                                        // stack trace appended.
                                        mensajeError = $"La factura con UUID [{gMaestraInfo.uuid}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {ex.Message} {ex.StackTrace}";
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(mensajeError))
                            {
                                throw new Exception(mensajeError);
                            }
                            else
                            {
                                // On success the wait form is closed before the message box. On
                                // failure the finally block closes it.
                                if (this.splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.CloseWaitForm();
                                }
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    // Only the message text is shown, with no caption or stack trace.
                    MessageBox.Show(exception.Message);
                }
                finally
                {
                    TempGridCheckMarkSelection?.ClearSelection();
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Saves a PDF of each checked record into a folder the user picks. A record with a linked
        /// attachment gets that file's bytes. Any other record is exported from one of two Crystal
        /// reports, both loaded once before the loop and reused with a new parameter for each row.
        /// A QR row is inserted before each record's output and deleted after it.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    string mensajeError = "";
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        string downloadPath = "";
                        FolderBrowserDialog folderBrowser = new FolderBrowserDialog();
                        folderBrowser.ShowDialog();
                        downloadPath = folderBrowser.SelectedPath;
                        if (!string.IsNullOrEmpty(downloadPath))
                        {
                            // Unlike the XML download, the wait form opens only after a folder has
                            // been chosen.
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                this.splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                this.splashScreenManager1.SetWaitFormDescription("...");
                            }
                            CLS_ReportBAL rep = new CLS_ReportBAL();
                            // If either report name is not found, reading .Id below throws and the
                            // whole export stops before any file is written.
                            CLS_ReportInfo rg = rep.GetReport(CurrentSettings.ReportNamegComprobante);
                            CLS_ReportInfo rn = rep.GetReport(CurrentSettings.ReportNamegRecibos);
                            string rptPathNomina = rep.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), rn.Id);
                            string rptPathGaudarta = rep.GetRPTFilePath(Path.Combine(Application.StartupPath, "RPT"), rg.Id);
                            // rdGuardata is loaded from the ReportNamegRecibos file and rdNomina
                            // from the ReportNamegComprobante file. The selection further down
                            // sends "Recibos de Nómina" rows to the first and all other rows to
                            // the second, the same pairing as the print preview.
                            CrystalDecisions.CrystalReports.Engine.ReportDocument rdGuardata = CLS_Report.LoadRPT(rptPathNomina, null);
                            CrystalDecisions.CrystalReports.Engine.ReportDocument rdNomina = CLS_Report.LoadRPT(rptPathGaudarta, null);
                            // The same AuditaNET-99 / other-98 split as the print preview, used
                            // for both insert and delete.
                            int qrCodeType = this.CurrentSatellite == SatelliteType.AuditaNET ? 99 : 98;

                            try
                            {
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Shows progress as position and total, for example "3 de 10".
                                this.splashScreenManager1.SetWaitFormDescription($"{i + 1} de {this.TempGridCheckMarkSelection.SelectedCount}");
                                CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                string gMaestraFileName = CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, CurrentSettings.OutputNameFormat) + ".PDF";
                                string pdf_filename = Path.Combine(downloadPath, gMaestraFileName);
                                CLS_QRCodeBAL cbarra = new CLS_QRCodeBAL();
                                CLS_gComprobanteInfo gComp = new CLS_gComprobanteInfo();
                                // A record without a comprobante entity gets no QR row, but the
                                // delete below still runs for its ID.
                                gComp = CurrentSettings.ComprobanteBAL.GetEntityObject(gMaestraInfo.ID);
                                if (gComp != null)
                                {
                                    cbarra.BuildAndInsertQRCode(qrCodeType, gMaestraInfo.ID, gMaestraInfo.Total,
                                        gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComp.SelloCFD,
                                        gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor,
                                        gMaestraInfo.uuid, 2);
                                }
                                if (gMaestraInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo fa = new CLS_FileAttachInfo();
                                    fa = new CLS_FileAttach().GetFileAttach(gMaestraInfo.IdPDF, true);
                                    // The attachment is used only if it is non-null with a
                                    // positive Id. Otherwise the row produces no file and no
                                    // error.
                                    if (fa != null && fa.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(pdf_filename, fa.FileData);
                                        // Only the attachment path writes a log entry. Its name is
                                        // Serie plus Folio with ".pdf".
                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", $"{gMaestraInfo.Serie}{gMaestraInfo.Folio}.pdf", "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                }
                                else
                                {
                                    CrystalDecisions.CrystalReports.Engine.ReportDocument rdoc = null;
                                    if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                        rdoc = rdGuardata;
                                    }
                                    else
                                    {
                                        rdoc = rdNomina;
                                    }
                                    // The report parameter gets one record's ID as text, for
                                    // example "15", unlike the comma-joined list used by the print
                                    // preview.
                                    rdoc.SetParameterValue("@gMaestraIds", gMaestraInfo.ID.ToString());
                                    rdoc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, pdf_filename);
                                }
                                // The delete uses this record's single ID, so each row's QR row is
                                // removed before the next row's is inserted.
                                cbarra.DeleteQRCode(qrCodeType, gMaestraInfo.ID);
                            }
                            }
                            finally
                            {
                                // The Crystal documents are closed and disposed whether or not
                                // the loop completes.
                                rdGuardata.Close();
                                rdGuardata.Dispose();
                                rdGuardata = null;
                                rdNomina.Close();
                                rdNomina.Dispose();
                                rdNomina = null;
                            }
                            // The wait form is closed before the result message. The outer finally
                            // closes it too when the loop threw.
                            if (this.splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }
                            if (!string.IsNullOrEmpty(mensajeError))
                            {
                                throw new Exception(mensajeError);
                            }
                            else
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message + "\n" + exception.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    // The checks are cleared whatever the outcome.
                    TempGridCheckMarkSelection?.ClearSelection();
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Writes each checked record's cancellation acknowledgment as an .xml file into a folder
        /// the user picks, with the same whitespace collapsing as the XML export. No wait form is
        /// shown. A row that fails is recorded and the loop continues.
        /// </summary>
        private void DescargarACBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                base.Cursor = Cursors.WaitCursor;
                try
                {
                    string mensajeError = "";
                    if ((this.TempGridCheckMarkSelection != null) && (this.TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        string downloadPath = "";
                        FolderBrowserDialog folderBrowser = new FolderBrowserDialog();
                        folderBrowser.ShowDialog();
                        downloadPath = folderBrowser.SelectedPath;
                        if (!string.IsNullOrEmpty(downloadPath))
                        {
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                if (gMaestraInfo != null)
                                {
                                    try
                                    {
                                        // The acknowledgment is copied into XML before the file
                                        // name is built, so GetMaestraOutputFileName receives the
                                        // record with XML set to it.
                                        gMaestraInfo.XML = gMaestraInfo.AcuseCancelado;

                                        string file_name = this.CurrentSettings.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, this.CurrentSettings.OutputNameFormat) + ".xml";
                                        string replacedXML = "";
                                        // A null AcuseCancelado throws on Trim and becomes the
                                        // per-row message below. An empty string writes an empty
                                        // file.
                                        replacedXML = gMaestraInfo.XML.Trim();
                                        replacedXML = System.Text.RegularExpressions.Regex.Replace(replacedXML, @">\s+<", "><");
                                        using (StreamWriter sw = new StreamWriter(Path.Combine(downloadPath, file_name)))
                                        {
                                            sw.Write(replacedXML);
                                            sw.Close();
                                        }
                                        // The log name uses Serie-Folio, for example "A-123.xml".
                                        // It can differ from the file name actually written.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                    }
                                    catch (Exception)
                                    {
                                        // As in the XML export, only the last failing row's
                                        // message survives.
                                        mensajeError = $"La factura con UUID [{gMaestraInfo.uuid}] no contiene Acuse de Cancelación";
                                    }
                                }
                            }
                            if (!string.IsNullOrEmpty(mensajeError))
                            {
                                throw new Exception(mensajeError);
                            }
                            else
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                            }
                        }
                    }
                }
                catch (Exception exception1)
                {
                    Exception exception = exception1;
                    MessageBox.Show(exception.Message);
                }
                finally
                {
                    // This handler does not clear the checked rows, unlike the XML and PDF
                    // downloads.
                    this.bEnableEvents = true;
                    base.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// The three grid-view buttons act directly on ImportGrid1View and neither check nor change
        /// bEnableEvents.
        /// </summary>
        private void ExpandbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // Each click flips the auto-filter row between shown and hidden.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }
    }
}
