/*
 * Event handlers for a DevExpress form that checks supplier RFCs under Articulo 69 or 69B. The
 * handlers email a status notification with an Excel attachment, search a typed list of RFCs, and
 * view or save the XML and PDF of invoices. The search handler fills dtRFCsInternos and dtFACTURAS
 * and joins them in dsVALIDATIONS, so the other actions depend on it running first. The
 * focus-change handlers record the focused row's ID or RFC in form fields, and the check-edit
 * handlers use those fields to flip "Marcar". The XML and PDF actions process every invoice row
 * with Marcar = True, clear each mark once that row succeeds, then commit table 1 with
 * AcceptChanges.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net.Mail;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;
using CrystalDecisions.CrystalReports.Engine;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200111 : DevExpress.XtraEditors.XtraForm
    {
        #region bbEnviarMail_ItemClick
        /// <summary>
        /// Builds and sends the notification email. It picks a template, fills its placeholders
        /// from dtRFCsInternos, attaches an Excel export of the visible grid when that grid has
        /// rows, and sends through the configured SMTP server. With AutoVerify set to No the user
        /// is asked first and shown the result; otherwise the method runs without dialogs and
        /// reports failures through SendMailError.
        /// </summary>
        private void bbEnviarMail_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The early return needs both conditions: an empty grid in JustNew mode. In the
                // other mode the mail still goes out with an empty grid, just without an
                // attachment.
                if ((gridViewBoletinados.RowCount <= 0) && (JustNew == TypeMail.JustNew))
                {
                    return;
                }
                // CompanyInfo is a form field, reloaded on every send because its Rfc starts the
                // attachment file name.
                CLS_CompaniaBAL bCompanyInfo = new CLS_CompaniaBAL();
                CompanyInfo = bCompanyInfo.GetCompaniaInfo();

                // The default is Yes, so automatic runs skip the confirmation and go straight to
                // sending.
                DialogResult res = DialogResult.Yes;
                if (AutoVerify == AutoStart.No)
                {
                    res = MessageBox.Show("¿Desea Enviar el Correo Electronico?", "Envio Correo", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                }
                if (res == DialogResult.Yes)
                {
                    //Datos SMPT
                    CLS_EstuderConfigurationInfo estuderConfigurationInfo = new CLS_EstuderConfigurationInfo();
                    CLS_ClientConfiguration clientConfiguration = new CLS_ClientConfiguration();
                    estuderConfigurationInfo = clientConfiguration.GetConfig();
                    CLS_Articulo69BAL bArt = new CLS_Articulo69BAL();
                    CLS_Articulo69B_BAL bArt69B = new CLS_Articulo69B_BAL();

                    // Mail is sent only when the SMTP login is non-empty and differs from this one
                    // fixed address; otherwise interactive runs are told to configure mail with F5
                    // and automatic runs do nothing.
                    if ((estuderConfigurationInfo.SmtpLogin != "cuenta.demo@correo.example") && (!string.IsNullOrEmpty(estuderConfigurationInfo.SmtpLogin)))
                    {
                        CLS_EmailTemplate emailTemplateBAL = new CLS_EmailTemplate();
                        CLS_EmailTemplateInfo emailTemplateInfo;
                        // Four templates are possible, chosen by article (69 or 69B) and by
                        // whether only new incidents are reported (JustNew) or the full status.
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            if (JustNew == TypeMail.JustNew)
                            {
                                emailTemplateInfo = emailTemplateBAL.GetEmailTemplate("Notificacion de Incidencias De Estatus Articulo69");
                            }
                            else
                            {
                                emailTemplateInfo = emailTemplateBAL.GetEmailTemplate("Notificacion De Estatus Articulo69");
                            }
                        }
                        else
                        {
                            if (JustNew == TypeMail.JustNew)
                            {
                                emailTemplateInfo = emailTemplateBAL.GetEmailTemplate("Notificacion de Incidencias De Estatus Articulo69B");
                            }
                            else
                            {
                                emailTemplateInfo = emailTemplateBAL.GetEmailTemplate("Notificacion De Estatus Articulo69B");
                            }
                        }
                        //Actualiza Barra Progreso
                        ProgramMessageBarStaticItem.Caption = "Enviando Correo...................";
                        //Datos SMPT
                        CLS_ClientConfiguration sMtpBal = new CLS_ClientConfiguration();
                        // The configuration is read a second time. Server, port, credentials and
                        // SSL come from this copy, while recipients and the login check above come
                        // from estuderConfigurationInfo.
                        CLS_EstuderConfigurationInfo sMTP = sMtpBal.GetConfig();

                        //Datos PLantilla
                        string Body = emailTemplateInfo.Body;
                        // @TOTAL becomes the row count of dtRFCsInternos and @TABLA becomes the
                        // HTML table built by the article's business class from the same rows. For
                        // example, 12 RFC rows turn "@TOTAL" into "12".
                        string BodyF = Body.Replace("@TOTAL", this.dtRFCsInternos.Rows.Count.ToString())
                            .Replace("@TABLA", (CurrentArticle == ArticleType.Articulo69 ? bArt.GetBodyPlantillaArticulo69(this.dtRFCsInternos) : bArt69B.GetBodyPlantillaArticulo69(this.dtRFCsInternos)));

                        // The name is the company RFC plus year, month, day, hour, minute and
                        // second joined as unpadded numbers. For example, 9:05:03 contributes
                        // "953", under the Temp folder of the current directory.
                        string pathxls = "" + System.Environment.CurrentDirectory + @"\Temp\" + CompanyInfo.Rfc + "_" + DateTime.Now.Year + DateTime.Now.Month + DateTime.Now.Day + DateTime.Now.Hour + DateTime.Now.Minute + DateTime.Now.Second + ".xlsx";
                        List<string> LinkFiles = new List<string>();
                        // The export uses the master view of whichever tab is selected
                        // (gridControl1 on the first tab, gridControl2 otherwise) and always
                        // passes gridViewFacturas as the detail view.
                        if (gridViewBoletinados.RowCount > 0)
                        {
                            if (this.xtraTabControl1.SelectedTabPage == xtraTabPage1)
                            {
                                ExportToExcel(pathxls, this.gridViewBoletinados, this.gridViewFacturas, this.gridControl1, false, false);
                            }
                            else
                            {
                                ExportToExcel(pathxls, this.RFCSgridView, this.gridViewFacturas, this.gridControl2, false, false);
                            }
                            LinkFiles.Add(pathxls);
                        }
                        List<string> Emails = new List<string>();
                        // AdministratorEmail may hold several addresses separated by ';', each
                        // becoming a recipient. With none configured, the mail goes to the SMTP
                        // login itself.
                        if (!string.IsNullOrEmpty(estuderConfigurationInfo.AdministratorEmail.ToString()))
                        {
                            string[] CorreoDirigido = estuderConfigurationInfo.AdministratorEmail.ToString().Split(new Char[] { ';' });
                            foreach (string s in CorreoDirigido)
                            {
                                Emails.Add(s);
                            }
                        }
                        else
                        {
                            Emails.Add(estuderConfigurationInfo.SmtpLogin.ToString());
                        }
                        
                        // Sender address, display name and subject come from the template; the
                        // sender is trimmed so stray spaces in stored templates do not break the
                        // address.
                        CLS_Email.SendEmailMessage(sMTP.SmtpServer, sMTP.SmtpPort, sMTP.SmtpLogin, sMTP.SmtpPass, emailTemplateInfo.EmailSender.Trim(), emailTemplateInfo.DisplayName, Emails, emailTemplateInfo.Subject, BodyF, false, true, LinkFiles, sMTP.SmtpSSL);
                        // The temporary workbook is removed after sending, and a failed delete is
                        // ignored so it never turns a sent mail into an error.
                        try
                        {
                            if (File.Exists(pathxls))
                            {
                                File.Delete(pathxls);
                            }
                        }
                        catch { }
                        //Actualiza Barra Progreso
                        ProgramMessageBarStaticItem.Caption = "";

                        if (AutoVerify == AutoStart.No)
                        {
                            MessageBox.Show("Correo Enviado", " Envio Correo", MessageBoxButtons.OK);
                        }
                    }
                    else
                    {
                        if (AutoVerify == AutoStart.No)
                        {
                            MessageBox.Show("No hay Correo Configurado. Favor de configurarlo presionando F5", " Envio Correo", MessageBoxButtons.OK);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Interactive runs get the full exception text; automatic runs forward only the
                // message to SendMailError, with no dialog.
                if (AutoVerify == AutoStart.No)
                {
                    MessageBox.Show(ex.ToString(), "Error de Envio de Correo", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                else
                {
                    SendMailError("Ocurrio un error durant en envio de Correo", ex.Message);
                }
            }
        }
        #endregion

        #region barLargeButtonItemVerXML
        /// <summary>
        /// Opens exactly one marked invoice's XML in the xANV100010 viewer. Zero or several marked
        /// rows only produce a message.
        /// </summary>
        private void barLargeButtonItemVerXML_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                DataRow[] drsFacturas;
                // The filter is the literal "Marcar = True"; string.Format with "{0}" adds nothing
                // to it.
                drsFacturas = dtFACTURAS.Select(string.Format("{0}", "Marcar = True"));
                if (drsFacturas.Length > 0)
                {
                    if (drsFacturas.Length == 1)
                    {
                        using (xANV100010 xform = new xANV100010())
                        {
                            foreach (DataRow dr in drsFacturas)
                            {
                                CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                                gMaestraInfo.ID = Convert.ToInt32(dr["num_doc"]);
                                // IsAuditaNet decides the store: rows downloaded from the SAT come
                                // from m_gMaestraSATBAL, the rest from m_gMaestraBAL.
                                gMaestraInfo.XML = (Convert.ToBoolean(dr["IsAuditaNet"])) ? m_gMaestraSATBAL.GetXML(gMaestraInfo.ID) : m_gMaestraBAL.GetXML(gMaestraInfo.ID);
                                // Null, empty or whitespace-only XML aborts with an explanatory
                                // message before the viewer opens; the row then stays marked.
                                if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                                    throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                                xform.gMaestraInfo = gMaestraInfo;
                                xform.ShowDialog();
                                // The mark is cleared only after the dialog closes, so a failure
                                // before this point leaves the row selected.
                                dr["Marcar"] = false;
                            }
                        }
                        // Table 1 of dsVALIDATIONS is the invoice table in the order
                        // simpleButton1_Click adds it; committing keeps the cleared marks from
                        // showing as pending edits.
                        dsVALIDATIONS.Tables[1].AcceptChanges();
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
            catch (Exception ex)
            {
                MessageBox.Show("barLargeButtonItemVerXML_ItemClick:" + ex.Message);
            }
        }
        #endregion

        #region gridViewFacturas_FocusedRowChanged
        /// <summary>
        /// Only detail (child) views update IDSeleccionada, which
        /// repositoryItemCheckEdit4_CheckedChanged uses to find the invoice whose check box was
        /// clicked. Errors, such as no focused row, are ignored.
        /// </summary>
        private void gridViewFacturas_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
        {
            try
            {
                if ((sender as DevExpress.XtraGrid.Views.Grid.GridView).IsDetailView)
                {
                    DataRow Titulo = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                    IDSeleccionada = Convert.ToInt32(Titulo["Num_doc"]);
                }
            }
            catch { }
        }
        #endregion
        #region barLargeButtonItemDescargarXML_ItemClick
        /// <summary>
        /// Writes the XML of every marked invoice to a folder chosen by the user, one file per
        /// invoice, and logs each download to the SAT log.
        /// </summary>
        private void barLargeButtonItemDescargarXML_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                DataRow[] drsFacturas;
                drsFacturas = dtFACTURAS.Select(string.Format("{0}", "Marcar = True"));
                Cursor = Cursors.WaitCursor;
                if (drsFacturas.Length >= 1)
                {
                    string path = "";
                    // The save dialog is used only to choose a directory; the typed file name is
                    // discarded and each file is named from the row. Cancelling leaves path empty,
                    // and nothing is written.
                    SaveFileDialog sfd = new SaveFileDialog();
                    sfd.FileName = "Save Here";
                    if (sfd.ShowDialog() == DialogResult.OK)
                    {
                        path = Path.GetDirectoryName(sfd.FileName);
                    }
                    if (!string.IsNullOrEmpty(path))
                    {
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }

                        this.splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                        // DoEvents lets the wait form paint before the blocking loop starts.
                        Application.DoEvents();
                        int Actualizar = 0;
                        foreach (DataRow dr in drsFacturas)
                        {
                            CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                            Actualizar++;
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("Descargando XML......{0} de {1}", Actualizar, drsFacturas.Length));
                            gMaestraInfo.ID = Convert.ToInt32(dr["num_doc"]);
                            // The same IsAuditaNet rule as the viewer picks which store the XML is
                            // read from.
                            gMaestraInfo.XML = (Convert.ToBoolean(dr["IsAuditaNet"])) ? m_gMaestraSATBAL.GetXML(gMaestraInfo.ID) : m_gMaestraBAL.GetXML(gMaestraInfo.ID);

                            // A null XML stops the whole batch. Files already written stay on disk
                            // and their rows stay unmarked; the remaining rows keep their marks.
                            if (gMaestraInfo.XML == null)
                                throw new Exception("No se encontro el XML");

                            XmlDocument doc = new XmlDocument();
                            string xmlText = gMaestraInfo.XML.Trim();
                            // Whitespace between tags is removed so the file is written compact;
                            // for example "<a>\n  <b/>" becomes "<a><b/>". Text inside elements is
                            // kept.
                            xmlText = Regex.Replace(xmlText, @">\s+<", "><");
                            // Files are named RFC_FolioSAT.xml, so a second invoice with the same
                            // RFC and folio overwrites the first in the same folder.
                            StreamWriter streamWriter = new StreamWriter(Path.Combine(path, string.Format("{0}_{1}.xml", dr["RFC"].ToString(), dr["FolioSAT"].ToString())));
                            streamWriter.Write(xmlText);
                            streamWriter.Close();


                            CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), "", 0, "Descarga OK", gMaestraInfo.Origen, "");

                            // Each row is unmarked right after its file is written, so after a
                            // failure only the rows still pending remain marked.
                            dr["Marcar"] = false;
                        }
                        //Actualiza Barra Progreso
                        ProgramMessageBarStaticItem.Caption = "";

                        MessageBox.Show("Descargar Finalizada", "Descargar", MessageBoxButtons.OK);
                        dsVALIDATIONS.Tables[1].AcceptChanges();

                        if (this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.CloseWaitForm();
                        }

                        this.Cursor = Cursors.Default;


                    }


                }
                else
                {
                    MessageBox.Show("No se ha seleccionado XML a Descargar.", "Descargar XML", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                // Closing the wait form here keeps it from staying on screen after an error; the
                // finally block restores the cursor in every case.
                if (this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.CloseWaitForm();
                }
                MessageBox.Show(ex.Message);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        #endregion




        #region barLargeButtonItemVerPDF_ItemClick

        /// <summary>
        /// Shows one Crystal report covering every marked invoice by passing their IDs as a single
        /// comma-separated parameter.
        /// </summary>
        private void barLargeButtonItemVerPDF_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                DataRow[] drsFacturas;
                drsFacturas = dtFACTURAS.Select(string.Format("{0}", "Marcar = True"));
                Cursor = Cursors.WaitCursor;
                CLS_ReportInfo reportObject = null;
                if (drsFacturas.Length >= 1)
                {
                    CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                    CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                    ArrayList paramsValue = new ArrayList();
                    string Ids = string.Empty;


                    //Actualiza Barra Progreso
                    ProgramMessageBarStaticItem.Caption = "Generando Reporte...................";

                    // The report is looked up again for each row, so the IsAuditaNet flag of the
                    // last marked row decides which report runs for the whole set.
                    foreach (DataRow dr in drsFacturas)
                    {
                        reportObject = (Convert.ToBoolean(dr["IsAuditaNet"])) ? reportBAL.GetReport("GetComprobantesSAT") : reportBAL.GetReport("GetComprobantes");

                        if (reportObject == null)
                            throw new Exception("No se ha encontrado el reporte.");

                        gMaestraInfo.ID = Convert.ToInt32(dr["num_doc"]);

                        // The IDs are joined with commas; marked rows with IDs 5, 8 and 13 give
                        // "5,8,13".
                        if (string.IsNullOrEmpty(Ids))
                        {
                            Ids = gMaestraInfo.ID.ToString();
                        }
                        else
                        {
                            Ids = string.Format("{0},{1}", Ids, gMaestraInfo.ID);
                        }

                        dr["Marcar"] = false;
                    }

                    paramsValue.Add(Ids);

                    //Reporte
                    CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();
                    CLS_gComprobanteInfo info = new CLS_gComprobanteInfo();
                    // gMaestraInfo is shared across the loop, so after it the ID is that of the
                    // last marked row. The QR record is built, and later removed, only for that
                    // document, using the SAT comprobante data.
                    info = new CLS_gComproanteSAT_BAL().GetEntityObject(gMaestraInfo.ID);
                    if (info != null)
                    {
                        qrCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, (decimal)info.Total, (decimal)gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, info.SelloCFD, info.ReceptorRFC, info.UUID, 2);
                    }
                    // The finally block removes the QR record with key 99 for that ID even when
                    // the report fails.
                    try
                    {
                        CLS_Report OReport = new CLS_Report();
                        OReport.PerformReport(reportObject.Id, paramsValue, 0);
                    }
                    finally
                    {
                        qrCodeBAL.DeleteQRCode(99, gMaestraInfo.ID);
                    }

                    //Actualiza Barra Progreso
                    ProgramMessageBarStaticItem.Caption = "";


                    dsVALIDATIONS.Tables[1].AcceptChanges();
                }
                else
                {
                    MessageBox.Show("No se ha seleccionado Documentos a visualizar.", "Ver PDF", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }
        #endregion

        #region repositoryItemCheckEdit4_CheckedChanged
        /// <summary>
        /// Toggles "Marcar" on the invoice whose Num_doc equals IDSeleccionada, flipping the stored
        /// value rather than reading the editor. If no row matches, indexing [0] throws and the
        /// catch drops the click silently.
        /// </summary>
        private void repositoryItemCheckEdit4_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                DataRow[] drsFacturacheck;
                string Documento = string.Format("Num_doc = {0}", IDSeleccionada);
                drsFacturacheck = dtFACTURAS.Select(Documento);
                if ((bool)drsFacturacheck[0]["Marcar"])
                {
                    drsFacturacheck[0]["Marcar"] = false;

                }
                else
                {
                    drsFacturacheck[0]["Marcar"] = true;

                }


            }
            catch { }
        }
        #endregion

        #region barLargeButtonItemDescargarPDF_ItemClick
        /// <summary>
        /// Exports each marked invoice to its own PDF in a folder chosen by the user. For each row
        /// it inserts a temporary QR record, runs the matching Crystal report file for that one ID,
        /// then removes the record.
        /// </summary>
        private void barLargeButtonItemDescargarPDF_ItemClick(object sender, ItemClickEventArgs e)
        {
            Cursor.Current = Cursors.WaitCursor;

            try
            {
                CLS_GeneralConfig_BAL bGeneralConfig = new CLS_GeneralConfig_BAL();
                CLS_GeneralConfig_Info GeneralConfigInfo = bGeneralConfig.GetGeneralConfigInfo();
                // OutputNameFormat is refreshed from the general configuration before the export
                // loop.
                OutputNameFormat = GeneralConfigInfo.FormatOutputName;
                DataRow[] drsFacturas;

                drsFacturas = dtFACTURAS.Select(string.Format("{0}", "Marcar = True"));
                string msjError = "";

                if (drsFacturas.Length >= 1)
                {
                    string path = "";
                    SaveFileDialog sfd = new SaveFileDialog();
                    sfd.FileName = "Save Here";
                    if (sfd.ShowDialog() == DialogResult.OK)
                    {
                        path = Path.GetDirectoryName(sfd.FileName);
                    }
                    if (!string.IsNullOrEmpty(path))
                    {
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }
                        this.splashScreenManager1.SetWaitFormCaption("Por favor espere...");

                        Application.DoEvents();

                        ReportDocument rptDocument = new ReportDocument();
                        CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();


                        int Actualizar = 0;

                        foreach (DataRow dr in drsFacturas)
                        {
                            Actualizar++;
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("Descargando PDF......{0} de {1}", Actualizar, drsFacturas.Length));
                            CLS_gMaestraInfo gMaestraInfo = new CLS_gMaestraInfo();
                            gMaestraInfo.ID = Convert.ToInt32(dr["num_doc"]);


                            //Reporte
                            CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();
                            CLS_gComprobanteInfo info;
                            CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                            CLS_ReportInfo reportObject;

                            // Unlike the view action, each row chooses its own data source and
                            // report: SAT-downloaded rows use the SAT comprobante and report, the
                            // others the internal ones.
                            if (Convert.ToBoolean(dr["IsAuditaNet"]))
                            {
                                info = new CLS_gComproanteSAT_BAL().GetEntityObject(gMaestraInfo.ID);
                                reportObject = reportBAL.GetReport("GetComprobantesSAT");
                            }
                            else
                            {
                                info = new CLS_gComprobanteBAL().GetEntityObject(gMaestraInfo.ID);
                                reportObject = reportBAL.GetReport("GetComprobantes");
                            }

                            if (reportObject == null)
                                throw new Exception("No se encuentra el reporte");

                            // When the comprobante data is missing, no QR record is inserted and
                            // the report still runs.
                            if (info != null)
                            {
                                qrCodeBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, (decimal)info.Total, (decimal)gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, info.SelloCFD, info.ReceptorRFC, info.UUID, 2);
                            }

                            // Files are named RFC_FolioSAT.PDF in the chosen folder, mirroring the
                            // XML download names.
                            string FileNameExtension = string.Format("{0}_{1}.PDF", dr["RFC"].ToString(), dr["FolioSAT"].ToString());
                            string outputPath = Path.Combine(path, FileNameExtension);
                            string rptFile = reportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"), reportObject.Id);

                            // The report receives only this row's ID as @gMaestraIds, so each PDF
                            // holds one document.
                            Hashtable parameters = new Hashtable();
                            parameters.Add("@gMaestraIds", gMaestraInfo.ID.ToString());


                            try
                            {
                                // The loaded report is disposed right after the export so each
                                // loop pass releases its Crystal document.
                                using (ReportDocument ReportSelect = CLS_Report.LoadRPT(rptFile, parameters))
                                {

                                    ReportSelect.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, outputPath);
                                }
                            }
                            finally
                            {
                                // The QR row with key 99 for this ID is removed even when the
                                // export throws.
                                qrCodeBAL.DeleteQRCode(99, gMaestraInfo.ID);
                            }

                            // Rows are unmarked one by one, so if a later row fails the PDFs
                            // already written keep their rows cleared.
                            dr["Marcar"] = false;
                        }

                        //Actualiza Barra Progreso
                        ProgramMessageBarStaticItem.Caption = "";

                        if (!string.IsNullOrEmpty(msjError))
                            throw new Exception(msjError);

                        MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        dsVALIDATIONS.Tables[1].AcceptChanges();
                        if (this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.CloseWaitForm();
                        }
                        this.Cursor = Cursors.Default;
                    }
                }
                else
                {
                    MessageBox.Show("No se ha seleccionado Documentos a Descargar.", "Descargar PDF", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                if (this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.CloseWaitForm();
                }
                MessageBox.Show(ex.Message + "\n" + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }
        #endregion

        #region gridViewIndividual_FocusedRowChanged
        /// <summary>
        /// Counterpart of gridViewFacturas_FocusedRowChanged that stores the focused detail row's
        /// num_doc in IDSeleccionadaIndividual; master-view focus and errors are ignored.
        /// </summary>
        private void FacturasgridView_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
        {
            try
            {
                if ((sender as DevExpress.XtraGrid.Views.Grid.GridView).IsDetailView)
                {
                    DataRow Titulo = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                    IDSeleccionadaIndividual = Convert.ToInt32(Titulo["num_doc"]);
                }
            }
            catch { }
        }
        #endregion

        /// <summary>
        /// Searches the RFCs typed one per line in textBoxListaEFC. It loads the matching RFC rows
        /// into dtRFCsInternos and, when relations are shown, their invoices into dtFACTURAS. It
        /// then rebuilds dsVALIDATIONS and binds the RFC table to gridControl2.
        /// </summary>
        private void simpleButton1_Click(object sender, EventArgs e)
        {
            splashScreenManager1.ShowWaitForm();
            splashScreenManager1.SetWaitFormCaption("Por favor espere un momento");
            splashScreenManager1.SetWaitFormDescription("Obteniendo Información del Proveedor...");

            try
            {
                DataTable dtExpanded = new DataTable();
                CLS_Articulo69BAL Art69 = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL Art69B = new CLS_Articulo69B_BAL();

                // Unbinding first keeps the grid from holding the tables that are removed from the
                // data set below.
                gridControl2.DataSource = null;

                String strSALIDA = string.Empty;
                String strSALIDAContratistas = string.Empty;
                string[] tempstring;
                string[] div = { "\r\n" };
                // Lines are split on "\r\n" with empty entries kept, so a blank line becomes an
                // empty RFC in the list.
                tempstring = textBoxListaEFC.Text.Split(div, StringSplitOptions.None);
                if ((!string.IsNullOrEmpty(textBoxListaEFC.Text)) && ((tempstring != null) && (tempstring.Length > 0)))
                {
                    foreach (string item in tempstring)
                    {
                        // Each RFC is quoted and any single quote doubled for the query list;
                        // lines "AAA" and "B'C" give "'AAA','B''C'".
                        string itemEscaped = item.Replace("'", "''");
                        if (string.IsNullOrEmpty(strSALIDA))
                        {
                            strSALIDA = "'" + itemEscaped + "'";
                        }
                        else
                        {
                            strSALIDA = strSALIDA + ",'" + itemEscaped + "'";
                        }
                    }

                    // When both combo boxes are on their first entry, only the RFC list filters
                    // the query. Otherwise the date range and the selected type and origin texts
                    // are also passed.
                    if ((comboBoxEditTipoIndividual.SelectedIndex == 0) && (comboBoxEditorigenindividual.SelectedIndex == 0))
                    {
                        dtRFCsInternos = (CurrentArticle == ArticleType.Articulo69) ? Art69.GetListaRFC(strSALIDA) : Art69B.GetListaRFC(strSALIDA);
                        ValidarDatatable = true;
                    }
                    else
                    {
                        // Dates are sent as yyyy-MM-dd strings built from the two date editors.
                        dtRFCsInternos = (CurrentArticle == ArticleType.Articulo69) ? 
                            Art69.GetListaRFC(Convert.ToDateTime(dateEditFHAINI.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEditFHAFINAL.EditValue).ToString("yyyy-MM-dd"), comboBoxEditTipoIndividual.Text, comboBoxEditorigenindividual.Text, strSALIDA)
                            : 
                            Art69B.GetListaRFC(Convert.ToDateTime(dateEditFHAINI.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEditFHAFINAL.EditValue).ToString("yyyy-MM-dd"), comboBoxEditTipoIndividual.Text, comboBoxEditorigenindividual.Text, strSALIDA);
                        ValidarDatatable = true;
                    }

                    splashScreenManager1.SetWaitFormDescription("Obteniendo comprobantes...");
                    FindExtraColumns(dtRFCsInternos);

                    // Invoices are reloaded only when RFC rows were found and relations are shown.
                    // Otherwise dtFACTURAS keeps whatever table it already held and is added to
                    // the set as it is.
                    if ((dtRFCsInternos != null) && (dtRFCsInternos.Rows.Count > 0) && (VerRelacion == VerRelacionType.Yes))
                    {
                        // The first argument is 0 for Articulo 69 and 1 for 69B; the origin
                        // combo's index is passed as it stands.
                        dtFACTURAS = Art69.GetRelatedInvoicesCallBack((CurrentArticle == ArticleType.Articulo69 ? 0 : 1), comboBoxEditorigenindividual.SelectedIndex, false);
                    }

                   

                    if (ValidarDatatable)
                    {
                        // The "Facturas" relation is dropped before the tables because a DataSet
                        // refuses to remove a table that still takes part in a relation.
                        if (dsVALIDATIONS.Relations.Contains("Facturas"))
                        {
                            dsVALIDATIONS.Relations.Remove("Facturas");
                        }
                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                        {
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                        }
                        if (dsVALIDATIONS.Tables.Contains("RFCExternos"))
                        {
                            dsVALIDATIONS.Tables.Remove("RFCExternos");
                        }
                        if (dsVALIDATIONS.Tables.Contains("Facturas"))
                        {
                            dsVALIDATIONS.Tables.Remove("Facturas");
                        }
                        // The tables are renamed before being added so the relation, the binding
                        // and the name checks above find them on the next search.
                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                    }
                    else
                    {
                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                        ValidarDatatable = true;
                    }
                    if (VerRelacion == VerRelacionType.Yes)
                    {
                        // The relation joins the two tables on RFC without creating constraints,
                        // so invoices whose RFC is not in the list do not cause an error.
                        DataRelation relFACTURAS = new DataRelation("Facturas", dtRFCsInternos.Columns["RFC"], dtFACTURAS.Columns["RFC"], false);
                        dsVALIDATIONS.Relations.Add(relFACTURAS);
                    }
                        
                    // The RFC table is bound by name, so it is shown even when an individual
                    // run's "RFCExternos" table sits before it in the set.
                    gridControl2.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                    gridControl2.RefreshDataSource();
                }
                else
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Buscar", MessageBoxButtons.OK);
                }
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
            catch (Exception ex)
            {
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
                MessageBox.Show(string.Format("simpleButton1_Click: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        private void btnLimpiar_Click(object sender, EventArgs e)
        {
            textBoxListaEFC.Text = string.Empty;
        }

        /// <summary>
        /// Toggles "Marcar" on the supplier row whose ID equals ProveedoresSeleccionados, then
        /// gives every invoice with RFC equal to RFCProveedor the same value. Both fields come from
        /// gridViewBoletinados_FocusedRowChanged, and any failure is ignored.
        /// </summary>
        private void repositoryItemCheckEditMarcarPrincipal_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                DataRow[] drsProveedores;
                string Documento = string.Format("ID = {0}", ProveedoresSeleccionados);
                bool bolMarcar = false;
                drsProveedores = dtRFCsInternos.Select(Documento);
                if ((bool)drsProveedores[0]["Marcar"])
                {
                    drsProveedores[0]["Marcar"] = false;
                    bolMarcar = false;
                }
                else
                {
                    drsProveedores[0]["Marcar"] = true;
                    bolMarcar = true;
                }

                // The cascade copies the new supplier state instead of flipping each invoice, so
                // the supplier and all its invoices end up with the same mark.
                Documento = string.Format("RFC = '{0}'", RFCProveedor);
                DataRow[] drsFacturacheck;
                drsFacturacheck = dtFACTURAS.Select(Documento);
                foreach (var item in drsFacturacheck)
                {
                    item["Marcar"] = bolMarcar;
                }
            }
            catch { }
        }

        #region gridViewBoletinados_FocusedRowChanged
        /// <summary>
        /// Records the ID and RFC of the focused supplier row for
        /// repositoryItemCheckEditMarcarPrincipal_CheckedChanged. It does not check IsDetailView,
        /// and errors such as no focused row are ignored.
        /// </summary>
        private void gridViewBoletinados_FocusedRowChanged(object sender, FocusedRowChangedEventArgs e)
        {
            try
            {
                DataRow Titulo = (sender as DevExpress.XtraGrid.Views.Grid.GridView).GetFocusedDataRow();
                ProveedoresSeleccionados = Convert.ToInt32(Titulo["ID"]);
                RFCProveedor = Titulo["RFC"].ToString();
            }
            catch { }
        }
        #endregion
    }
}
