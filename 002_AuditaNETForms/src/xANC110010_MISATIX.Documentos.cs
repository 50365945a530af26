/*
 * Ribbon and grid handlers for a window that lists invoice records; each action works on the rows
 * checked in TempGridCheckMarkSelection, read as CLS_gMaestraInfo objects. Most action handlers
 * follow the same pattern: they run only while bEnableEvents is true, clear it and show a wait
 * cursor, do their work inside try, show any exception in a message box, and restore the flag and
 * cursor in finally. The data for each action comes from business objects held by
 * CurrentSettings_MISATIX: stored XML by UUID, file attachments, report definitions and QR images
 * keyed by 99. The results go to viewer dialogs, files in a folder the user picks, a printed
 * report, or session variables before the window closes. The last two handlers shape the grid
 * itself: they show money in en-US currency format and fill unbound tax columns from
 * dtFacturasImpuestos.
 */
using System;
using System.Collections;
using System.Data;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using AuditaNET.Controls;
using AuditaNET.Forms.Clasificaciones;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;


namespace AuditaNET.Forms
{
    public partial class xANC110010_MISATIX : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Opens the classifications dialog for the one selected grouping, passing its Id and
        /// Nombre, the year and month chosen on screen, and a program name that depends on the
        /// current satellite. When the list is null or holds zero or several ids, the handler does
        /// nothing and shows no message. After the dialog closes, it clears the checked rows and
        /// calls loadActualDate.
        /// </summary>
        private void ReportesBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // bEnableEvents acts as a re-entrancy guard. While one handler has it set to false,
            // every handler that checks it returns at once, so a second click during slow work is
            // ignored. The finally block sets it back on every exit path.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    if (ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 1)
                    {
                        CLS_AgrupacionesInfo entityObjects =
                            CurrentSettings_MISATIX.AgrupacionesBAL.
                                GetEntityObjects(ctrL_GeneralAgrupacion1.AgrupacionIdList[0]);

                        // Month is the combo index plus one, so index 0 gives 1 and index 11 gives
                        // 12. Convert.ToInt32 turns a null EditValue into a year of 0.
                        xANC320010 clasificacionesForm = new xANC320010
                        {
                            AgrupacionId = entityObjects.Id,
                            GroupName = entityObjects.Nombre,
                            ShowConfigurationButtons = false,
                            Anio = Convert.ToInt32(AnioSpinEdit.EditValue),
                            Mes = MonthComboBoxEdit.SelectedIndex + 1,
                            _ProgramName = CurrentSatellite_MISATIX == SatelliteType.AuditaNET ? "AuditaNET" : "Guardata"
                        };

                        // ShowDialog hides a modal form when it closes but does not dispose it, so
                        // the using block disposes the dialog once it returns.
                        using (xANC320010 form = clasificacionesForm)
                        {
                            form.ShowDialog(this);
                            TempGridCheckMarkSelection.ClearSelection();
                            loadActualDate();
                        }
                    }


                }
                catch (Exception ex)
                {
                    // The message and the stack trace are joined with no separator between them.
                    MessageBox.Show(ex.Message + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // The status message is cleared in finally, so it is reset after both success
                    // and failure.
                    SetProgramMessage("");
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }
        /// <summary>
        /// Hands one checked invoice back through session variables and then closes the window.
        /// With zero rows checked nothing happens, and with two or more the user is told to pick
        /// one. If SesionId is not positive or the row is not a CLS_gMaestraInfo, the handler falls
        /// through and reruns the search.
        /// </summary>
        private void SelectSINFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // This is the same as setting the flag to false, because the enclosing check has
                // just proved it is true.
                bEnableEvents = !bEnableEvents;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            if (TempGridCheckMarkSelection.SelectedCount > 1)
                            {
                                MessageBox.Show("Solo se puede seleccionar un XML, favor de verificar.", string.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information);
                                // Returning from inside try still runs finally, so the flag and
                                // the cursor are restored.
                                return;
                            }
                            else
                            {

                                if (SesionId > 0)
                                {
                                    var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                                    if (gMaestraInfo != null)
                                    {
                                        // The variables are stored under the session id as text,
                                        // on the connection held in stringConexionSINF. The ID and
                                        // Total values are converted with ToString before they are
                                        // stored.
                                        var session = new CLS_SESS_VARS(SesionId.ToString())
                                        {
                                            ConnectionString = stringConexionSINF
                                        };
                                        session.putVar("ID_FIELD", gMaestraInfo.ID.ToString());
                                        session.putVar("RFCEmisor_FIELD", gMaestraInfo.RFCEmisor);
                                        session.putVar("UUID_FIELD", gMaestraInfo.uuid);
                                        session.putVar("TOTAL_FIELD", gMaestraInfo.Total.ToString());
                                        // Close is called while the flag is still false. The
                                        // finally block runs after the return and restores the
                                        // flag on the closing form.
                                        Close();
                                        return;
                                    }
                                }
                            }
                            // PerformClick only raises the search handler while bEnableEvents is
                            // true, because that handler checks the same flag. So it is switched
                            // on just for this call, then off again until finally restores it.
                            // This line is not reached after Close().
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                }
                catch (Exception error)
                {
                    MessageBox.Show(error.Message + Environment.NewLine + error.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Shows the XML of exactly one checked invoice in the viewer dialog. The XML is fetched
        /// again by UUID rather than read from the grid row. Any other number of checked rows
        /// raises the message that only one may be chosen. The finally block clears the checked
        /// rows in every case.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1)
                    {
                        using (xANV100010 form = new xANV100010())
                        {
                            var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;

                            // The fetched XML is written onto the grid row's own object, so the
                            // row keeps it after the dialog closes.
                            gMaestraInfo.XML = CurrentSettings_MISATIX.m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);

                            // IsNullOrEmpty misses text made only of whitespace, so the trimmed
                            // comparison catches that case too. For example, "  \r\n" trims to ""
                            // and raises the missing-XML message.
                            if (string.IsNullOrEmpty(gMaestraInfo.XML) || (string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0))
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verifique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }
                            else
                            {
                                form.gMaestraInfo = gMaestraInfo;
                                form.ShowDialog();
                                return;
                            }
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }

                }
                catch (Exception error)
                {
                    MessageBox.Show(error.Message + Environment.NewLine + error.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }
        /// <summary>
        /// Shows the cancellation receipt of one checked invoice in the same viewer used for the
        /// XML. The invoice must be marked Cancelado and must have a non-empty AcuseCancelado.
        /// Otherwise an exception stops the handler, and the using block disposes the viewer
        /// without showing it.
        /// </summary>
        private void VerACBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount == 1)
                    {
                        using (xANV100010 form = new xANV100010())
                        {
                            var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            if (!gMaestraInfo.Cancelado)
                            {
                                throw new Exception("Este comprobante no está cancelado");
                            }

                            string acuse = gMaestraInfo.AcuseCancelado;
                            if (string.IsNullOrEmpty(acuse))
                            {
                                throw new Exception("Este comprobante no tiene Acuse de Cancelación");
                            }

                            // The receipt replaces the row's XML text, so the viewer receives the
                            // row with XML holding the receipt. The row object keeps the receipt
                            // in XML afterwards.
                            gMaestraInfo.XML = acuse;
                            form.gMaestraInfo = gMaestraInfo;
                            form.ShowDialog();
                            return;
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }

                }
                catch (Exception error)
                {
                    MessageBox.Show(error.Message + Environment.NewLine + error.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }
        /// <summary>
        /// Prints the print-format report for every checked invoice in a single run. Only the first
        /// checked row decides which report is used, and that report is applied to all checked
        /// rows. With nothing checked the handler does nothing.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            //para el formato de impresion
                            var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                            // Origen is trimmed and compared case-sensitively. Only the exact text
                            // "Recibos de Nómina" selects the payroll receipt report, and any
                            // other origin selects the invoice report.
                            if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                            {
                                ReportInfo = reportBAL.GetReport(CurrentSettings_MISATIX.ReportNamegRecibos);
                            }
                            else
                            {
                                ReportInfo = reportBAL.GetReport(CurrentSettings_MISATIX.ReportNamegComprobante);
                            }
                            // ReportInfo is a field of the form, so the chosen report stays stored
                            // after this handler ends.
                            if (ReportInfo == null)
                            {
                                throw new Exception("No se ha encontrado el reporte.");
                            }

                            ArrayList reportIds = new ArrayList();
                            string ids = string.Empty;
                            CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // A QR code is built for every selected row, so each printed
                                // invoice gets its own; all are deleted after the report.
                                gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                // The IDs are collected into one comma-separated string. For
                                // example, checked IDs 5, 8 and 12 give "5,8,12".
                                if (string.IsNullOrEmpty(ids))
                                {
                                    ids = gMaestraInfo.ID.ToString();
                                }
                                else
                                {
                                    ids = string.Format("{0},{1}", ids, gMaestraInfo.ID);
                                }
                                var comprobanteInfo = new CLS_gComprobanteInfo();
                                // The empty object is replaced by the lookup result. A row with no
                                // invoice detail gets no QR image but still has its ID in the list
                                // sent to the report.
                                comprobanteInfo = CurrentSettings_MISATIX.ComprobanteBAL.GetEntityObject(gMaestraInfo.ID);
                                if (comprobanteInfo != null)
                                {
                                    // The QR image is inserted under key 99 just before the report
                                    // runs and removed right after it, so the report can read it only
                                    // during that window. If PerformReport throws, the delete is
                                    // skipped and the rows stay in place.
                                    QRCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio,
                                           gMaestraInfo.VersionCFDI, comprobanteInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor,
                                        gMaestraInfo.uuid, 2);
                                }
                            }
                            // reportIds holds one element: the whole comma-separated string, not
                            // one entry per invoice.
                            reportIds.Add(ids);

                            CLS_Report tm_Grp_Report = new CLS_Report();
                            tm_Grp_Report.connectionString = CONFIG.SystemConnectionString;
                            // The report reads the QR rows inserted above, so it must run after
                            // the loop and before the delete.
                            tm_Grp_Report.PerformReport(ReportInfo.Id, reportIds, 0);

                            // The delete uses the same key 99 and the same comma list, so it
                            // removes the images for every ID that was sent.
                            QRCodeBAL.DeleteQRCode(99, ids);

                            // The checked rows are cleared only when printing succeeds. After an
                            // exception they stay checked.
                            TempGridCheckMarkSelection.ClearSelection();
                        }
                    }
                }
                catch (Exception error)
                {
                    MessageBox.Show(error.Message + Environment.NewLine + error.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Opens the stored PDF of one checked invoice, or offers to attach one when none exists.
        /// Zero rows, several rows, or a row that is not a CLS_gMaestraInfo each raise a different
        /// message. IdPDF greater than zero marks an invoice that already has an attachment.
        /// </summary>
        private void VerPDFBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection == null)
                    {
                        throw new Exception("Debe seleccionar al menos un comprobante");
                    }
                    if (TempGridCheckMarkSelection.SelectedCount == 0)
                    {
                        throw new Exception("Debe seleccionar al menos un comprobante");
                    }
                    if (TempGridCheckMarkSelection.SelectedCount != 1)
                    {
                        throw new Exception("Solamente se puede seleccionar un comprobante");
                    }
                    var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                    if (gMaestraInfo == null)
                    {
                        throw new Exception("El comprobante no existe");
                    }
                    if (gMaestraInfo.IdPDF > 0)
                    {
                        CLS_FileAttachInfo attachInfo =
                                                    new CLS_FileAttachInfo();
                        attachInfo = new CLS_FileAttach().GetFileAttach(gMaestraInfo.IdPDF, true);
                        if (attachInfo == null)
                        {
                            throw new Exception("No se puede obtener el archivo adjunto");
                        }

                        // The Temp folder is built from the process's current directory, not from
                        // the folder of the program file.
                        var temp = System.IO.Path.Combine(System.Environment.CurrentDirectory, "Temp");
                        if (!System.IO.Directory.Exists(temp))
                        {
                            System.IO.Directory.CreateDirectory(temp);
                        }

                        // The temporary file uses the attachment's own file name, so a file of the
                        // same name already in Temp is overwritten.
                        var tempFile = System.IO.Path.Combine(temp, attachInfo.FileName);
                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(tempFile, attachInfo.FileData);

                        using (System.Diagnostics.Process process = new System.Diagnostics.Process())
                        {
                            process.StartInfo.FileName = tempFile;
                            // Start returns false when no new process is started, for example when
                            // an already running viewer opens the file. In that case there is no
                            // wait and no delete, and the file stays in Temp.
                            if (process.Start())
                            {
                                // WaitForExit blocks the UI thread until the viewer exits.
                                // bEnableEvents stays false during that time, so the window's
                                // other actions are ignored.
                                process.WaitForExit();

                                // A failed delete is ignored, for example when another program
                                // still has the file open.
                                try
                                {
                                    System.IO.File.Delete(tempFile);
                                }
                                catch
                                {

                                }
                            }
                        }
                    }
                    else
                    {
                        // Answering No leaves the invoice unchanged.
                        if (MessageBox.Show("Este documento no tiene un PDF adjunto, ¿desea agregar uno?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            OpenFileDialog fichero = new OpenFileDialog();
                            // The filter lists only .pdf files. Whatever bytes the chosen file
                            // holds are stored, and the content type is set to "PDF".
                            fichero.Filter = "Pdf files (*.pdf)|*.pdf";
                            fichero.RestoreDirectory = true;
                            if (fichero.ShowDialog() == DialogResult.OK)
                            {
                                CLS_FileAttachInfo attachInfo = new CLS_FileAttachInfo();
                                CLS_FileAttach fileAttachBAL = new CLS_FileAttach();
                                fileAttachBAL.ConnectionString = CONFIG.SystemConnectionString;
                                attachInfo.AttachDate = DateTime.Today;
                                attachInfo.IdSec = gMaestraInfo.ID;
                                attachInfo.ProgramSec = "GuardataPDF";
                                // The stored name is built from Serie and Folio, not from the
                                // chosen file's name. For example, Serie "A" and Folio "123" give
                                // "A123.pdf".
                                attachInfo.FileName = string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio);
                                attachInfo.FileData = File.ReadAllBytes(fichero.FileName);
                                attachInfo.ContentType = "PDF";
                                // The attachment must be saved first so that Save can return its
                                // new id. The invoice is saved next with that id in IdPDF, so
                                // later clicks find the attachment.
                                var attachId = fileAttachBAL.Save(attachInfo);
                                gMaestraInfo.IdPDF = attachId;
                                CurrentSettings_MISATIX.m_gMaestraBAL.Save(gMaestraInfo);
                            }
                        }
                    }


                }
                catch (Exception error)
                {
                    MessageBox.Show(error.Message + Environment.NewLine + error.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Writes the stored XML of each checked invoice to a folder the user picks. An invoice
        /// that fails does not stop the loop, and each failure's message is kept and shown.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    string messageError = "";
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            // The wait form is shown only if it is not already visible, so it is
                            // never shown twice.
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                            }

                            splashScreenManager1.SetWaitFormDescription("Iniciando la exportacion...");
                            string path = "";
                            FolderBrowserDialog folderBrowser = new FolderBrowserDialog();

                            // Only for this one license serial does the folder browser start at
                            // the user profile. Every other serial keeps the dialog's default
                            // root.
                            if (CONFIG.LicenseSerial == "XXXX-XXXX-XXXX-0000")
                                folderBrowser.RootFolder = Environment.SpecialFolder.UserProfile;
                            // The dialog result is not checked. If the user cancels, SelectedPath
                            // is normally empty and nothing is written, and the wait form shown
                            // above is closed in finally.
                            folderBrowser.ShowDialog();
                            path = folderBrowser.SelectedPath;

                            if (!string.IsNullOrEmpty(path))
                            {
                                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                {
                                    var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                    if (gMaestraInfo != null)
                                    {
                                        try
                                        {
                                            // The counter is shown from 1, so the first of 3 files
                                            // shows [1 de 3].
                                            splashScreenManager1.SetWaitFormCaption(string.Format("Exportando [{0} de {1}]", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                            splashScreenManager1.SetWaitFormDescription(string.Format("Exportando [{0}] ...", gMaestraInfo.uuid));
                                            // The XML is fetched by UUID for each row. A failed
                                            // fetch or write is caught below, and the loop moves
                                            // on to the next row.
                                            var sXML = CurrentSettings_MISATIX.m_gMaestraBAL.GetGenericXML(gMaestraInfo.uuid);

                                            // The regex removes the whitespace between one tag and
                                            // the next. For example, "</a>\n  <b>" becomes
                                            // "</a><b>", and an element holding only spaces, such
                                            // as "<a> </a>", becomes "<a></a>".
                                            sXML = Regex.Replace(sXML, @">\s+<", "><", RegexOptions.None);

                                            // The file name comes from GetMaestraOutputFileName
                                            // with the configured OutputNameFormat, plus ".xml".
                                            // This StreamWriter constructor overwrites an existing
                                            // file, so two rows that produce the same name leave
                                            // only the later one.
                                            using (StreamWriter outputFile = new StreamWriter(Path.Combine(path, string.Format("{0}.xml", CurrentSettings_MISATIX.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, CurrentSettings_MISATIX.OutputNameFormat)))))
                                            {
                                                outputFile.Write(sXML);
                                                outputFile.Close();
                                            }
                                        }
                                        catch (Exception identifier)
                                        {
                                            // The text always says the XML is missing, whatever
                                            // the exception was. The real message and stack trace
                                            // are added after it.
                                            messageError += string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1} {2}", gMaestraInfo.uuid, identifier.Message, identifier.StackTrace) + Environment.NewLine;
                                        }

                                    }
                                }

                                if (!string.IsNullOrEmpty(messageError))
                                {
                                    // The throw comes after the loop, so every row has been tried
                                    // before the errors are shown. The success message is skipped
                                    // in that case.
                                    throw new Exception(messageError);
                                }

                                // The wait form is closed before the success message so it does
                                // not cover the message box.
                                if (splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.CloseWaitForm();
                                }

                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }

                }
                catch (Exception error)
                {
                    // Only the message is shown here, without the stack trace the other handlers
                    // add.
                    MessageBox.Show(error.Message);
                }
                finally
                {
                    // This closes the wait form on any exit, including a cancelled folder choice
                    // and the error throw above.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Writes one PDF per checked invoice to a chosen folder. Each invoice's stored attachment
        /// is copied when it has one. Otherwise its print-format report is rendered and exported as
        /// PDF. A row that throws ends the loop; the remaining rows are not written, and the outer
        /// catch shows the error.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;

                try
                {
                    string messageError = "";
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            string path = "";
                            FolderBrowserDialog folderBrowser = new FolderBrowserDialog();
                            folderBrowser.ShowDialog();
                            path = folderBrowser.SelectedPath;

                            if (!string.IsNullOrEmpty(path))
                            {
                                // Here the wait form appears only after a folder is chosen, and
                                // its caption is set only when it was not already visible.
                                if (!splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.ShowWaitForm();
                                    splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                    splashScreenManager1.SetWaitFormDescription("...");
                                }
                                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                {
                                    // The counter starts at 1, so the second of five rows shows "2
                                    // de 5".
                                    splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                    var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;

                                    // The name uses the same output format as the XML download,
                                    // but with an upper-case ".PDF" extension.
                                    var nombre = string.Format("{0}.PDF", CurrentSettings_MISATIX.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, CurrentSettings_MISATIX.OutputNameFormat));

                                    var fileName = Path.Combine(path, nombre);
                                    // The QR code is built for every row, even rows whose stored
                                    // PDF is copied as-is. It is deleted at the end of each pass,
                                    // even if the row throws.
                                    CLS_QRCodeBAL QRCodeBAL = new CLS_QRCodeBAL();
                                    var comprobanteInfo = new CLS_gComprobanteInfo();
                                    comprobanteInfo = CurrentSettings_MISATIX.ComprobanteBAL.GetEntityObject(gMaestraInfo.ID);
                                    if (comprobanteInfo != null)
                                    {
                                        QRCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio,
                                               gMaestraInfo.VersionCFDI, comprobanteInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor,
                                            gMaestraInfo.uuid, 2);
                                    }

                                    try
                                    {
                                    // An invoice with a stored PDF is never rendered. If the
                                    // attachment is null or its Id is not positive, nothing is
                                    // written and nothing is logged for that row, and no message
                                    // is shown.
                                    if (gMaestraInfo.IdPDF > 0)
                                    {
                                        CLS_FileAttachInfo attachInfo =
                                                new CLS_FileAttachInfo();
                                        attachInfo = new CLS_FileAttach().GetFileAttach(gMaestraInfo.IdPDF, true);
                                        if (attachInfo != null)
                                        {
                                            if (attachInfo.Id > 0)
                                            {
                                                LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(fileName, attachInfo.FileData);
                                                // The log entry names the file as Serie and Folio
                                                // with a .pdf extension.
                                                CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");
                                            }
                                        }
                                    }
                                    else
                                    {

                                        //para el formato de impresion
                                        
                                        CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                                        // Unlike the print action, the report is chosen again for
                                        // each row, so payroll and invoice rows can be mixed in
                                        // one download.
                                        if (string.Equals(gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                        {
                                            ReportInfo = reportBAL.GetReport(CurrentSettings_MISATIX.ReportNamegRecibos);
                                        }
                                        else
                                        {
                                            ReportInfo = reportBAL.GetReport(CurrentSettings_MISATIX.ReportNamegComprobante);
                                        }
                                        if (ReportInfo == null)
                                        {
                                            throw new Exception("No se ha encontrado el reporte.");
                                        }


                                        // The report file is looked up by report id inside the RPT
                                        // folder under the current directory.
                                        string ReportPath = reportBAL.GetRPTFilePath(System.IO.Path.Combine(
                                            System.Environment.CurrentDirectory, @"RPT"), ReportInfo.Id);

                                        Hashtable infoDictionary = new Hashtable();
                                        // The report receives this one invoice's ID as text under
                                        // the parameter name "@gMaestraIds". The QR image inserted
                                        // above for the same ID can be read during the export.
                                        infoDictionary.Add("@gMaestraIds", gMaestraInfo.ID.ToString());

                                        // The using block disposes the loaded report after the
                                        // export, once for each row.
                                        using (CrystalDecisions.CrystalReports.Engine.ReportDocument reportDocument = CLS_Report.LoadRPT(ReportPath, infoDictionary))
                                        {
                                          reportDocument.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, fileName);
                                        }
                                    }
                                    }
                                    finally
                                    {
                                        // The delete passes this row's single ID with the same key
                                        // 99 used for the insert.
                                        QRCodeBAL.DeleteQRCode(99, gMaestraInfo.ID);
                                    }
                                }

                                // The wait form is closed before any message so the dialog is not
                                // hidden behind it.
                                if (splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.CloseWaitForm();
                                }

                                if (!string.IsNullOrEmpty(messageError))
                                {
                                    throw new Exception(messageError);
                                }
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }

                }
                catch (Exception error)
                {
                    MessageBox.Show(error.Message + "\n" + error.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }
        /// <summary>
        /// Writes each checked invoice's cancellation receipt as XML. A row with no receipt fails
        /// on Trim of a null value, and every failing UUID is reported.
        /// </summary>
        private void DescargarACBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    string messageError = "";
                    if (TempGridCheckMarkSelection != null)
                    {
                        if (TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            string path = "";
                            FolderBrowserDialog folderBrowser = new FolderBrowserDialog();
                            folderBrowser.ShowDialog();
                            path = folderBrowser.SelectedPath;

                            if (!string.IsNullOrEmpty(path))
                            {

                                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                {
                                    var gMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                    if (gMaestraInfo != null)
                                    {
                                        try
                                        {
                                            // The receipt is copied onto the row's XML property. A
                                            // null receipt then makes Trim throw, and the row is
                                            // reported as failing.
                                            gMaestraInfo.XML = gMaestraInfo.AcuseCancelado;
                                            XmlDocument xmldoc = new XmlDocument();
                                            string sXML = gMaestraInfo.XML.Trim();

                                            // The same whitespace-between-tags removal as in the
                                            // XML download is applied.
                                            sXML = Regex.Replace(sXML, @">\s+<", "><", RegexOptions.None);

                                            // The name is built the same way as in the XML
                                            // download. If both the invoice XML and its receipt
                                            // are saved to one folder, the later file overwrites
                                            // the earlier one.
                                            StreamWriter outputFile = new StreamWriter(Path.Combine(path, string.Format("{0}.xml", CurrentSettings_MISATIX.m_gMaestraBAL.GetMaestraOutputFileName(gMaestraInfo, CurrentSettings_MISATIX.OutputNameFormat))));
                                            outputFile.Write(sXML);
                                            outputFile.Close();

                                            // This log entry joins Serie and Folio with a hyphen,
                                            // so "A" and "123" give "A-123.xml".
                                            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");


                                        }
                                        catch (Exception)
                                        {
                                            // The exception details are dropped, and the message
                                            // always says the receipt is missing, even when the
                                            // failure came from the file write.
                                            messageError += string.Format("La factura con UUID [{0}] no contiene Acuse de Cancelación", gMaestraInfo.uuid) + Environment.NewLine;
                                        }

                                    }
                                }

                                if (!string.IsNullOrEmpty(messageError))
                                {
                                    // The errors are raised only after every row has been tried,
                                    // and the success message is then skipped.
                                    throw new Exception(messageError);
                                }

                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }

                    }
                }
                catch (Exception error)
                {
                    // Only the message text is shown, with no stack trace.
                    MessageBox.Show(error.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                }
            }
        }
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
            // Each click shows or hides the auto-filter row above the column headers.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }
        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The same button both opens and closes the find panel, depending on whether it is
            // visible.
            if (ImportGrid1View.IsFindPanelVisible)
            {
                ImportGrid1View.HideFindPanel();
            }
            else
            {
                ImportGrid1View.ShowFindPanel();
            }
        }
        private void ExportExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
        }
        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ImportGrid1View.ShowPrintPreview();
        }

        /// <summary>
        /// Builds a fresh en-US NumberFormatInfo on every cell paint, so money columns show a
        /// dollar sign and dot decimals whatever the machine culture is. CurrencyNegativePattern 14
        /// is the .NET pattern that wraps negatives in parentheses with the symbol inside, so
        /// -1234.5 shows as ($ 1,234.50), as in the other invoice windows.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, CustomColumnDisplayTextEventArgs e)
        {
            NumberFormatInfo usNumberFormat = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            usNumberFormat.CurrencyNegativePattern = 14;
            var currencyText = string.Format(usNumberFormat, "{0:c2}", e.Value);


            // Only these four field names, matched exactly and case-sensitively, get the currency
            // text. Every other column keeps its default display even though the text was built
            // for it.
            if (e.Column.FieldName == "Total" ||
                e.Column.FieldName == "Subtotal" ||
                e.Column.FieldName == "Iva" ||
                e.Column.FieldName == "Descuento")
            {
                e.DisplayText = currencyText;
            }
        }
        /// <summary>
        /// Fills the unbound tax columns named in columnasNuevas. Each value is looked up in
        /// dtFacturasImpuestos by the row's invoice ID and the column's field name. Only reads are
        /// handled, so values typed into these cells are not stored. When there is no table, the
        /// table is empty, or no row matches, e.Value is left unset and the cell stays blank.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
            {
                CLS_gMaestraInfo gMaestraInfo = (CLS_gMaestraInfo)e.Row;

                if (gMaestraInfo != null && dtFacturasImpuestos != null && dtFacturasImpuestos.Rows.Count > 0)
                {
                    // Single quotes in the field name are doubled so the DataTable filter stays
                    // valid. For example, ID 42 and column "ISR" give the filter "ID=42 AND
                    // IMP='ISR'".
                    var auxTable = dtFacturasImpuestos.Select(string.Format("ID={0} AND IMP='{1}'", gMaestraInfo.ID, e.Column.FieldName.Trim().Replace("'", "''")));
                    if (auxTable.Length > 0)
                    {
                        // Only the first matching row is used. The amount is turned into text and
                        // parsed back with the current culture before ToCurrency formats it for
                        // the row.
                        var importe = Convert.ToDouble(auxTable[0]["IMPORTE"].ToString());
                        e.Value = ToCurrency(importe, gMaestraInfo);
                    }
                }


            }
        }
    }
}
