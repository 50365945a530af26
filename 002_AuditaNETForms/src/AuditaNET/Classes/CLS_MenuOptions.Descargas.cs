/*
 * Menu actions that export stored fiscal documents, load a parameter catalogue, start an external
 * Guardata.exe process, and open the Article 69/69-B and SAT request monitor forms. The export
 * methods accept a comma-separated UUID list or read it from a session variable. Each UUID is
 * resolved to a record through CLS_gMaestraSAT_BAL.GetEntityObjectsByUUID, and the record's ID
 * drives the XML lookup or the Crystal report. Output file names come from the general
 * configuration's FormatOutputName, and a blank CONFIG.UsernameEstuder means the report's own
 * connection is used instead of CONFIG.SystemConnectionString. The form launchers read positional
 * string parameters, where a missing or unrecognised value leaves the form's default. Most
 * exceptions are caught and shown in message boxes rather than passed to the caller.
 */
using AuditaNET.Forms;
using AuditaNET.Properties;
using DevExpress.Printing;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.Forms;
using static LORVAVEX.EVRERA.GLOBAL;
using AuditaNET.Forms.Articulo69;
using AuditaNET.Forms.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using CrystalDecisions.CrystalReports.Engine;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.EVRERA.Classes;
using AuditaNET.Forms.Clasificaciones;

namespace AuditaNET.Classes
{
    /// <summary>
    /// Lista de opciones del Menu para AuditaNet
    /// </summary>
    public partial class CLS_MenuOptions : BaseMenuOptions
    {
        /// <summary>
        /// Inicia todo lo relacionado a ver un pdf de pago peso a peso.
        /// </summary>
        /// <param name="UUID">UUID relacionado al pago que deseas ver.</param>
        private void PerformVerPDFPago(string UUID)
        {
            // Any failure in the lookups or in report generation is caught at the end and shown
            // with its stack trace, so the caller never sees an exception.
            try
            {
                CLS_gMaestraSAT_BAL l_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                string[] m_UUID = null;

                // Split the input into individual UUIDs; entries are not trimmed, so "A, B" keeps
                // the leading space on the second UUID and that exact text is what gets looked up.
                if (UUID.Contains(","))
                {
                    char delimitador = ',';
                    string[] arregloUUID = UUID.Split(delimitador);
                    m_UUID = new string[arregloUUID.Length];

                    for (int i = 0; i < arregloUUID.Length; i++)
                    {
                        m_UUID[i] = arregloUUID[i];
                    }
                }
                else
                {
                    m_UUID = new string[1];
                    m_UUID[0] = UUID;
                }
                var m_TaxpayerFieldNames = new CLS_gMaestraSATFieldNames();
                // Only the first UUID is checked for existence and used to choose the report, so
                // all UUIDs in one call share the report type of the first.
                var m_gMaestraInfo = l_gMaestraSAT_BAL.GetEntityObjectsByUUID(m_UUID[0].ToString(), m_TaxpayerFieldNames);

                if (m_gMaestraInfo == null)
                {
                    throw new Exception("El comprobante relacionado no está importado");
                }

                var l_ReportBAL = new CLS_ReportBAL();

                CLS_ReportInfo v_ReportInfo = null;

                // Payroll receipts get the "GetRecibosSAT" report and every other origin gets
                // "GetComprobantesSAT"; the comparison trims the stored Origen and is
                // case-sensitive.
                if (System.String.Equals(m_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                {
                    v_ReportInfo = l_ReportBAL.GetReport("GetRecibosSAT");
                }
                else
                {
                    v_ReportInfo = l_ReportBAL.GetReport("GetComprobantesSAT");
                }

                if (v_ReportInfo == null)
                {
                    throw new Exception("No se ha encontrado el reporte.");
                }

                ArrayList v_ParameterList = new ArrayList();
                string v_UUIDcons = string.Empty;
                // Each UUID is resolved again to its internal ID, and the IDs are joined with
                // commas into a single report parameter, e.g. UUIDs "A,B" with IDs 15 and 22 give
                // "15,22".
                for (int i = 0; i < m_UUID.Length; i++)
                {
                    m_gMaestraInfo = l_gMaestraSAT_BAL.GetEntityObjectsByUUID(m_UUID[i], m_TaxpayerFieldNames);
                    if (string.IsNullOrEmpty(v_UUIDcons))
                    {
                        v_UUIDcons = m_gMaestraInfo.ID.ToString();
                    }
                    else
                    {
                        v_UUIDcons = string.Format("{0},{1}", v_UUIDcons, m_gMaestraInfo.ID);
                    }
                }
                v_ParameterList.Add(v_UUIDcons);
                // With no UsernameEstuder configured the report runs with CLS_Report's default
                // connection; otherwise the system connection string is passed explicitly.
                if (string.IsNullOrWhiteSpace(CONFIG.UsernameEstuder)) {
                    new CLS_Report().PerformReport(v_ReportInfo.Id, v_ParameterList, 0);
                } else {
                    new CLS_Report() { connectionString = CONFIG.SystemConnectionString }.PerformReport(v_ReportInfo.Id, v_ParameterList, 0);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Inicia todos los procesos para el cambio de relación de documentos Descarga de XML
        /// </summary>
        private void PeformDescargarXML(string UUID, string SessionID)
        {
            // Unlike the PDF export, an error here is shown with its message only, without a stack
            // trace.
            try
            {
                var l_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();

                // Nothing happens unless the user confirms; answering No returns silently.
                if (MessageBox.Show("¿Desea exportar los XMLs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                {
                    string errorLogs = "";
                    string m_Format = string.Empty;

                    // A non-empty SessionID replaces the UUID argument with the "EXE.&UUID"
                    // session variable, so the passed UUID is only used when SessionID is empty.
                    if (SessionID != "")
                    {
                        var v_Session_Vars = new CLS_SESS_VARS(SessionID);
                        bool v_Ok = true;
                        UUID = v_Session_Vars.getVar("EXE.&UUID", ref v_Ok);
                    }

                    // FormatOutputName is read once and passed to GetMaestraOutputFileName for
                    // every file, so all exported files follow the same naming pattern.
                    m_Format = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo().FormatOutputName;

                    string[] m_UUID = null;

                    if (UUID.Contains(","))
                    {
                        char delimitador = ',';
                        string[] arregloUUID = UUID.Split(delimitador);
                        m_UUID = new string[arregloUUID.Length];

                        for (int i = 0; i < arregloUUID.Length; i++)
                        {
                            m_UUID[i] = arregloUUID[i];
                        }
                    }
                    else
                    {
                        m_UUID = new string[1];
                        m_UUID[0] = UUID;
                    }

                    var m_TaxpayerFieldNames = new CLS_gMaestraSATFieldNames();

                    string PdfString = "";

                    // The save dialog is used only to choose a folder: the typed file name is
                    // discarded and only its directory is kept.
                    System.Windows.Forms.SaveFileDialog path = new System.Windows.Forms.SaveFileDialog();

                    path.FileName = "Save Here";
                    if (path.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        PdfString = System.IO.Path.GetDirectoryName(path.FileName);
                        // If the chosen path has no directory part, the method ends without
                        // writing anything or showing a message.
                        if (!string.IsNullOrEmpty(PdfString))
                        {
                            for (int i = 0; i < m_UUID.Length; i++)
                            {
                                //Remove SessionID associated of UUID
                                if (m_UUID[i].Length > 36)
                                {
                                    // A value longer than the 36-character textual UUID has a
                                    // trailing dash and one to five digits removed, e.g.
                                    // "…-0123456789ab-42" becomes "…-0123456789ab".
                                    m_UUID[i] = Regex.Replace(m_UUID[i], "-[0-9]{1,5}$", "");
                                }

                                CLS_gMaestraInfo gMaestraInfo = l_gMaestraSAT_BAL.GetEntityObjectsByUUID(m_UUID[i], m_TaxpayerFieldNames);
                                // UUIDs with no imported record are skipped without any entry in
                                // the error log.
                                if (gMaestraInfo != null)
                                {
                                    // Per-document failures are collected rather than thrown, so
                                    // one missing XML does not stop the remaining exports.
                                    try
                                    {
                                        gMaestraInfo.XML = l_gMaestraSAT_BAL.GetXML(gMaestraInfo.ID);

                                        // Se genera de esta manera por que se removian los [CR] que se encuentran en el adenda.
                                        string xmlString = gMaestraInfo.XML.Trim(); 
                                        // Eliminar espacios en blanco entre los tags
                                        xmlString = Regex.Replace(xmlString, @">\s+<", "><", RegexOptions.None);

                                        // StreamWriter with a path overwrites any existing file of
                                        // the same name and writes UTF-8 without a byte order
                                        // mark.
                                        StreamWriter sw = new StreamWriter(Path.Combine(PdfString, string.Format("{0}.xml", l_gMaestraSAT_BAL.GetMaestraOutputFileName(gMaestraInfo, m_Format))));
                                        sw.Write(xmlString);
                                        sw.Close();
                                    }
                                    catch (Exception ex)
                                    {
                                        // The message includes the exception text, and each
                                        // failure adds one line to the accumulated log.
                                        errorLogs += string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", gMaestraInfo.uuid, ex.Message) + Environment.NewLine;
                                    }
                                }
                            }
                            // All collected errors are raised together after the loop, so the
                            // outer catch shows them in one box and the success message is
                            // skipped; files already written stay on disk.
                            if (!string.IsNullOrEmpty(errorLogs))
                            {
                                throw new Exception(errorLogs);
                            }
                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
                        }
                    }
                    else
                    {
                        // Shown only when the folder dialog is cancelled, not when the initial
                        // confirmation is declined.
                        MessageBox.Show("Descargar XML Cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Inicia todos los procesos para el cambio de relación de documentos Descarga de PDF
        /// </summary>
        private void PeformDescargarPDF(string UUID, string SessionID)
        {
            // Any exception, including a missing report or an unimported UUID, ends the whole
            // export and shows only its message; PDFs already exported remain in the folder.
            try
            {
                // The confirmation comes before the session variable is read, the reverse of the
                // XML export's order.
                if (MessageBox.Show("¿Desea exportar los PDFs seleccionados?.", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                {
                    var l_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                    string[] m_UUID = null;
                    string m_Format = string.Empty;

                    m_Format = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo().FormatOutputName;

                    // A non-empty SessionID overrides the UUID argument with the "EXE.&UUID"
                    // session variable.
                    if (SessionID != "")
                    {
                        var v_Session_Vars = new CLS_SESS_VARS(SessionID);
                        bool v_Ok = true;
                        UUID = v_Session_Vars.getVar("EXE.&UUID", ref v_Ok);
                    }

                    if (UUID.Contains(","))
                    {
                        char delimitador = ',';
                        string[] arregloUUID = UUID.Split(delimitador);
                        m_UUID = new string[arregloUUID.Length];

                        for (var i = 0; i < arregloUUID.Length; i++)
                        {
                            m_UUID[i] = arregloUUID[i];
                        }
                    }
                    else
                    {
                        m_UUID = new string[1];
                        m_UUID[0] = UUID;
                    }

                    string PdfString = "";

                    System.Windows.Forms.SaveFileDialog path = new System.Windows.Forms.SaveFileDialog();
                    path.FileName = "Save Here";
                    // Only the directory of the chosen file name is kept as the target folder;
                    // cancelling the dialog shows the cancellation message.
                    if (path.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                    {
                        PdfString = System.IO.Path.GetDirectoryName(path.FileName);
                        if (!string.IsNullOrEmpty(PdfString))
                        {
                            for (int i = 0; i < m_UUID.Length; i++)
                            {
                                //Remove SessionID associated of UUID
                                if (m_UUID[i].Length > 36)
                                {
                                    // Strips a trailing "-digits" suffix of one to five digits
                                    // from values longer than a 36-character UUID before the
                                    // lookup.
                                    m_UUID[i] = Regex.Replace(m_UUID[i], "-[0-9]{1,5}$", "");
                                }

                                var m_TaxpayerFieldNames = new CLS_gMaestraSATFieldNames();
                                // The report type is chosen on every iteration from the first
                                // UUID's record, not from the current one.
                                CLS_gMaestraInfo v_gMaestraInfo = l_gMaestraSAT_BAL.GetEntityObjectsByUUID(m_UUID[0].ToString(), m_TaxpayerFieldNames);
                                var l_ReportBAL = new CLS_ReportBAL();
                                CLS_ReportInfo v_ReportInfo = null;

                                if (System.String.Equals(v_gMaestraInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                {
                                    v_ReportInfo = l_ReportBAL.GetReport("GetRecibosSAT");
                                }
                                else
                                {
                                    v_ReportInfo = l_ReportBAL.GetReport("GetComprobantesSAT");
                                }

                                if (v_ReportInfo == null)
                                {
                                    throw new Exception("No se ha encontrado el reporte.");
                                }

                                // The current UUID's own record supplies the ID and the file name;
                                // a missing record aborts the loop with an exception.
                                v_gMaestraInfo = l_gMaestraSAT_BAL.GetEntityObjectsByUUID(m_UUID[i], m_TaxpayerFieldNames);
                                if (v_gMaestraInfo == null)
                                {
                                    throw new Exception("El comprobante relacionado no está importado");
                                }

                                // The file is named from the configured output format plus ".PDF"
                                // inside the chosen folder, and an existing file of that name is
                                // replaced by the export.
                                var v_FileName = string.Format("{0}.PDF", l_gMaestraSAT_BAL.GetMaestraOutputFileName(v_gMaestraInfo, m_Format));
                                var MergeFileName = Path.Combine(PdfString, v_FileName);

                                // The .rpt file is resolved under an "RPT" folder of the current
                                // working directory, so the export depends on the process's
                                // working directory and not on the executable's folder.
                                var RPTPath = l_ReportBAL.GetRPTFilePath(Path.Combine(Environment.CurrentDirectory, "RPT"),
                                                                    v_ReportInfo.Id);
                                // The report receives one record per export through the
                                // "@gMaestraIds" parameter, unlike PerformVerPDFPago, which sends
                                // all IDs in one comma-separated value.
                                var v_Params = new Hashtable();
                                v_Params.Add("@gMaestraIds", v_gMaestraInfo.ID.ToString());
                                // A blank UsernameEstuder loads the report with its default
                                // connection; otherwise the system connection string is supplied,
                                // mirroring PerformVerPDFPago.
                                if (string.IsNullOrWhiteSpace(CONFIG.UsernameEstuder)) {
                                    // The using block disposes the ReportDocument after each
                                    // export, so one report is open at a time.
                                    using (ReportDocument rpt = CLS_Report.LoadRPT(RPTPath, v_Params)) {
                                        rpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, MergeFileName);
                                    }
                                } else {
                                    using (ReportDocument rpt = CLS_Report.LoadRPT(RPTPath, v_Params, CONFIG.SystemConnectionString)) {
                                        rpt.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, MergeFileName);
                                    }
                                }
                            }
                            // The success message is reached only if every UUID exported without
                            // an exception.
                            MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
                        }
                    }
                    else
                    {
                        MessageBox.Show("Descargar PDF Cancelado", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, MessageBoxOptions.DefaultDesktopOnly);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Carga la informacion de ParametrosAuditaNET.xml
        /// </summary>
        /// <param name="Param">Parametro que se requiere.</param>
        private void PerformParamAuditaNet(string Param)
        {
            // The existence flag is filled by GetParametrosAuditaNET but is not read afterwards in
            // this method.
            bool v_Exist = false;

            try
            {
                using (var v_Form = new xANC270010()) // ParametrosAuditaNET
                {
                    // Errors in loading are swallowed inside GetParametrosAuditaNET, so the form
                    // can open with an empty table.
                    var v_ds = GetParametrosAuditaNET(Param, ref v_Exist);
                    v_Form.setDataSource(v_ds);
                    v_Form.ShowDialog();
                }
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }

        /// <summary>
        /// Carga el ds de ParametrosAuditaNET.xml
        /// </summary>
        /// <param name="Param">Parametro que se requiere.</param>
        /// <returns>Un DataTable con la informacion de los parametros.</returns>
        private DataTable GetParametrosAuditaNET(string Param, ref bool Exist)
        {
            // Returns the first table of ParametrosAuditaNET.xml and sets Exist to true only when
            // a row's trimmed Parameter equals Param and its trimmed Description is not empty.
            DataSet v_ds;
            DataTable v_dt = new DataTable();
            // Exist starts false, so it stays false on any failure or when no matching row is
            // found.
            Exist = false;
            var path = string.Empty;
            try
            {
                // The file lives in the current working directory.
                path = string.Format("{0}\\ParametrosAuditaNET.xml", Environment.CurrentDirectory);

                // Both branches end with the same content: the file is always rewritten from the
                // embedded ParametrosAuditaNET resource, so any manual edits to it are lost on
                // each call.
                if (!File.Exists(path))
                {
                    StreamWriter sw = new StreamWriter(path);
                    sw.Write(Resources.ParametrosAuditaNET);
                    sw.Close();
                }
                else
                {
                    File.Delete(path);
                    StreamWriter sw = new StreamWriter(path);
                    sw.Write(Resources.ParametrosAuditaNET);
                    sw.Close();
                }

                v_ds = new DataSet();
                // The XML is read back from disk, so the returned table reflects the resource text
                // just written.
                v_ds.ReadXml(path);
                if (v_ds != null && v_ds.Tables.Count > 0)
                {
                    v_dt = v_ds.Tables[0];
                    foreach (DataRow item in v_dt.Rows)
                    {
                        // The match is case-sensitive, and only the stored value is trimmed, not
                        // Param; the loop stops at the first matching row that has a description.
                        if (Param.Equals(item["Parameter"].ToString().Trim()))
                        {
                            if (!string.IsNullOrEmpty(item["Description"].ToString().Trim()))
                            {
                                Exist = true;
                                break;
                            }
                        }
                    }

                    if (v_dt.Rows.Count > 0)
                    {
                        return v_dt;
                    }
                }
                else
                {
                    // This exception is caught by the empty catch below, so a file without tables
                    // yields the empty DataTable created at the start.
                    throw new Exception("El archivo ParametrosAuditaNET.xml no tiene registros.");
                }
            }
            catch (Exception) { }

            // Reached when the table has no rows or an exception occurred; the caller receives the
            // empty or partly read table rather than an error.
            return v_dt;
        }

        /// <summary>
        /// Comienza el proceso para que se ejecute el pago emitido
        /// </summary>
        private void performPagosEmitidosGuardata()
        {
            // Runs Guardata.exe from the application's startup folder with the login, the password
            // and the mode code "GBB", using the current working directory as its working folder.
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "Guardata.exe");
            p.StartInfo.Arguments = QuoteArgument(gUsuario.Login) + " " + QuoteArgument(gUsuario.Password) + " GBB";
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();
            // WaitForExit blocks the calling thread until Guardata.exe ends, so the menu does not
            // respond while it runs.
            p.WaitForExit();
        }

        /// <summary>
        /// Comienza el proceso para que se ejecute el pago recibido
        /// </summary>
        private void performPagosrecibidosGuardata()
        {
            // Same launch as performPagosEmitidosGuardata, differing only in the mode code "GBA"
            // passed as the third argument.
            Process p = new Process();
            p.StartInfo.FileName = Path.Combine(Application.StartupPath, "Guardata.exe");
            p.StartInfo.Arguments = QuoteArgument(gUsuario.Login) + " " + QuoteArgument(gUsuario.Password) + " GBA";
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            p.StartInfo.WorkingDirectory = System.Environment.CurrentDirectory;
            p.Start();
            // Blocks the calling thread until the external process exits.
            p.WaitForExit();
        }

        /// <summary>
        /// Corrige el paper, aplica por Cliente y proveedor
        /// </summary>
        private void CorregirPaper(int yyyy, int mm)
        {
            // Delegates the correction for the given year and month to CLS_Paper_DAL.
            new CLS_Paper_DAL().CorregirDocumentosRelacionados(yyyy, mm);
        }

        /// <summary>
        /// Muestra la forma de agrupaciones del SAT.
        /// </summary>
        private void performgAgrupacionesSAT()
        {
            // Opens the xANC290010 form through performForm.
            performForm(new xANC290010());
        }

        /// <summary>
        /// Ejecuta articulo 69 con archivo cargado de manera masiva o especifico.
        /// Se define por código en el menosystems OPCIONES iniciar).
        /// </summary>
        /// <param name="m_ParameterList"></param>
        private void performArticulo69Persolizado(List<String> m_ParameterList)
        {
            // A null list shows the missing-parameters message, but an empty list throws
            // ArgumentOutOfRangeException at index 0 because the count is not checked before that
            // read.
            if (m_ParameterList != null)
            {
                // The defaults are relation view on and mail on; later positions override them
                // only when present.
                var v_frm = new xANP200111();
                v_frm.VerRelacion = xANP200111.VerRelacionType.Yes;
                v_frm.SendMail = true;

                // Artículo 69 última version sin carga de archivo masivo
                if (m_ParameterList[0].ToString() == "0")
                {
                    v_frm.CurrentArticle = xANP200111.ArticleType.Articulo69;
                    v_frm.Text = "Articulo 69";
                }
                // Artículo 69B última version sin carga de archivo masivo
                if (m_ParameterList[0].ToString() == "1")
                {
                    v_frm.CurrentArticle = xANP200111.ArticleType.Articulo69B;
                    v_frm.Text = "Articulo 69-B";
                }

                // Inicia el SERVICIO (Sólo si es necesario si no puede ser un proceso por UI)
                if (m_ParameterList.Count > 1 && m_ParameterList[1] != null)
                {
                    if (m_ParameterList[1].ToString() == "START")
                    {
                        v_frm.AutoVerify = xANP200111.AutoStart.Yes;
                    }
                }

                // Position 2 sets the origin: "0" all, "1" suppliers, "2" clients. Any other
                // value, or null, keeps the form's default, while a list of at most two entries
                // forces All.
                if (m_ParameterList.Count > 2)
                {
                    if (m_ParameterList[2] != null)
                    {
                        if (m_ParameterList[2].ToString() == "0")
                        {
                            v_frm.Origin = xANP200111.OriginType.All;
                        }
                        else if (m_ParameterList[2].ToString() == "1")
                        {
                            v_frm.Origin = xANP200111.OriginType.Suppliers;
                        }
                        else if (m_ParameterList[2].ToString() == "2")
                        {
                            v_frm.Origin = xANP200111.OriginType.Clients;
                        }
                    }
                }
                else
                {
                    v_frm.Origin = xANP200111.OriginType.All;
                }

                // Position 3 equal to "0" turns the relation view off; any other value keeps it
                // on. A null entry here throws NullReferenceException, since it is not checked
                // before ToString.
                if (m_ParameterList.Count > 3)
                {
                    if (m_ParameterList[3].ToString() == "0")
                    {
                        v_frm.VerRelacion = xANP200111.VerRelacionType.No;
                    }
                }

                if (m_ParameterList.Count > 4)
                {
                    if (m_ParameterList[4] != null)
                    {
                        // Position 4 turns mail on only for "1", so any other non-null value, e.g.
                        // "0", turns the default-on mail off.
                        v_frm.SendMail = m_ParameterList[4].ToString() == "1";
                    }
                }

                if (m_ParameterList.Count > 5)
                {
                    if (m_ParameterList[5] != null)
                    {
                        // Position 5 chooses which mails go out: "1" new only, "2" new and without
                        // incident, anything else all. Example: ["1","START","2","0","0","2"]
                        // gives Article 69-B, auto verify, clients, no relation view, no mail, and
                        // OnlyNewAndWithoutIncident.
                        if (m_ParameterList[5].ToString() == "1")
                        {
                            v_frm.JustNew = xANP200111.TypeMail.JustNew;
                        }
                        else if (m_ParameterList[5].ToString() == "2")
                        {
                            v_frm.JustNew = xANP200111.TypeMail.OnlyNewAndWithoutIncident;
                        }
                        else
                        {
                            v_frm.JustNew = xANP200111.TypeMail.All;
                        }
                    }
                }
                
                performForm(v_frm);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Ejecuta articulo 69 con archivo cargado de manera masiva o especifico.
        /// Se define por código en el menosystems OPCIONES iniciar).
        /// </summary>
        /// <param name="m_ParameterList"></param>
        private void performArticulo69Persolizado2(List<String> m_ParameterList)
        {
            // A null list shows the missing-parameters message; an empty list throws at index 0.
            if (m_ParameterList != null)
            {
                var frm_xANP200211 = new xANP200211();

                // Artículo 69 última version sin carga de archivo masivo
                if (m_ParameterList[0].ToString() == "0")
                {
                    frm_xANP200211.CurrentArticle = xANP200211.ArticleType.Articulo69;
                    frm_xANP200211.Text = "Articulo 69";
                }

                // Artículo 69B última version sin carga de archivo masivo
                if (m_ParameterList[0].ToString() == "1")
                {
                    frm_xANP200211.CurrentArticle = xANP200211.ArticleType.Articulo69B;
                    frm_xANP200211.Text = "Articulo 69-B";
                }

                // Inicia el SERVICIO (Sólo si es necesario si no puede ser un proceso por UI)
                if (m_ParameterList.Count > 1)
                {
                    if (m_ParameterList[1] != null)
                    {
                        if (m_ParameterList[1].ToString() == "START")
                        {
                            frm_xANP200211.AutoVerify = xANP200211.AutoStart.Yes;
                        }
                    }
                }

                // An origin value other than "0", "1" or "2" leaves the form's default, while a
                // list of at most two entries sets All.
                if (m_ParameterList.Count > 2)
                {
                    if (m_ParameterList[2] != null)
                    {
                        if (m_ParameterList[2].ToString() == "0")
                        {
                            frm_xANP200211.Origin = xANP200211.OriginType.All;
                        }
                        else if (m_ParameterList[2].ToString() == "1")
                        {
                            frm_xANP200211.Origin = xANP200211.OriginType.Suppliers;
                        }
                        else if (m_ParameterList[2].ToString() == "2")
                        {
                            frm_xANP200211.Origin = xANP200211.OriginType.Clients;
                        }
                    }
                }
                else
                {
                    frm_xANP200211.Origin = xANP200211.OriginType.All;
                }

                performForm(frm_xANP200211);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Inicia el concentrado del Artículo 69 y 69B
        /// </summary>
        /// <param name="m_ParameterList"></param>
        private void performArticulo69And69BConcentrado(List<String> m_ParameterList)
        {
            // A null list shows the missing-parameters message; an empty list throws at index 0.
            if (m_ParameterList != null)
            {
                var frm_xANP200112 = new xANP200112();

                // Artículo 69 última version sin carga de archivo masivo
                if (m_ParameterList[0].ToString() == "0")
                {
                    frm_xANP200112.CurrentArticle = xANP200112.ArticleType.Articulo69;
                    frm_xANP200112.Text = "Articulo 69 Concentrado";
                }

                // Artículo 69B última version sin carga de archivo masivo
                if (m_ParameterList[0].ToString() == "1")
                {
                    frm_xANP200112.CurrentArticle = xANP200112.ArticleType.Articulo69B;
                    frm_xANP200112.Text = "Articulo 69-B Concentrado";
                }

                // The billing-detail flag is set only when the list has exactly two entries: "0"
                // turns it off and any other value turns it on. With one entry or more than two,
                // the form's default is kept.
                if (m_ParameterList.Count == 2)
                {
                    if (m_ParameterList[1].ToString() == "0")
                    {
                        frm_xANP200112.DetalladoFacturacion = false;
                    }
                    else
                    {
                        frm_xANP200112.DetalladoFacturacion = true;
                    }
                }

                performForm(frm_xANP200112);
            }
            else
            {
                MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Inicia la configuración del XML para el envío por mail.
        /// </summary>
        private void performConfigurarXMLConcentrado()
        {
            // Opens the xANC200113 configuration form through performForm with no parameters.
            var frm_xANP200113 = new xANP200113();
            performForm(frm_xANP200113);
        }

        #region Proceso SNC - SATWS

        /// <summary>
        /// Ejecuta automaticamente la solicitud.
        /// </summary>
        /// <param name="ParameterList">Parametros para el start automatico.</param>
        private void performEnvioSolicitud(List<String> ParameterList)
        {
            var frm_xANC340010 = new AuditaNET.Forms.SATWSProcess.xANC340010();
            // The branch checks the class field m_ParameterList; when it has entries, the form
            // gets IsAuto true and the ParameterList argument, otherwise IsAuto false and no
            // parameters.
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                frm_xANC340010.IsAuto = true;
                frm_xANC340010.ParameterList = ParameterList;
                performForm(frm_xANC340010);
            }
            else
            {
                frm_xANC340010.IsAuto = false;
                frm_xANC340010.ParameterList = null;
                performForm(frm_xANC340010);
            }
        }

        /// <summary>
        /// Ejecuta automaticamente la solicitud para los WS.
        /// </summary>
        /// <param name="ParameterList">Parametros para el start automatico.</param>
        private void performEnvioSolicitudWS(List<String> ParameterList)
        {
            var frm_xANC340012 = new xANC340012();
            // Same selection as performEnvioSolicitud, for the xANC340012 form: a non-empty
            // m_ParameterList field means automatic mode with the passed ParameterList.
            if (m_ParameterList != null && m_ParameterList.Count > 0)
            {
                frm_xANC340012.IsAuto = true;
                frm_xANC340012.ParameterList = ParameterList;
                performForm(frm_xANC340012);
            }
            else
            {
                frm_xANC340012.IsAuto = false;
                frm_xANC340012.ParameterList = null;
                performForm(frm_xANC340012);
            }
        }

        /// <summary>
        /// Inicia el monitor del SAT. Para revisar las solicitudes por UUID.
        /// </summary>
        /// <param name="ParameterList"></param>
        private void performMonitorSAT(List<String> ParameterList)
        {
            // A null permission array ends the method silently, without any message.
            var PermisosAuditaNET = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
            if (PermisosAuditaNET == null) {
                return;
            }

            // The monitor opens only when entry 6 of the permission array is true; otherwise the
            // user gets the no-permission message.
            if (PermisosAuditaNET[6])
            {
                // The null check is on the class field m_ParameterList, while the values below are
                // read from the argument, which must hold at least two entries or indexing throws.
                if (m_ParameterList != null)
                {
                    var frm_xANC350010 = new xANC350010();
                    // Positions 0 and 1 become LoadByUser and AutoStart, each true only for "1".
                    frm_xANC350010.LoadByUser = ParameterList[0].ToString() == "1";
                    frm_xANC350010.AutoStart = ParameterList[1].ToString() == "1";

                    if (ParameterList.Count > 2)
                    {
                        // Position 2, when present, is parsed as the request document number;
                        // non-numeric text throws FormatException, which nothing in this method
                        // catches.
                        frm_xANC350010.NumDoc_Solicitud = Convert.ToInt32(ParameterList[2].ToString());
                    }

                    // Position 3 sets the cancelled-search value, which defaults to 1 when the
                    // list has three or fewer entries.
                    if (ParameterList.Count > 3)
                    {
                        frm_xANC350010.BusquedaCancelado = Convert.ToInt32(ParameterList[3].ToString());
                    }
                    else
                    {
                        frm_xANC350010.BusquedaCancelado = 1;
                    }

                    var cls_proceso = new CLS_SATWSProcess();
                    // The instance name is built from the title and CONFIG.ProjectCode; an empty
                    // or null name means the form is never shown.
                    var v_InstanceName = cls_proceso.CreateTagForm("Monitor Solicitudes SAT (WS)", CONFIG.ProjectCode);

                    if (!string.IsNullOrEmpty(v_InstanceName))
                    {
                        frm_xANC350010.Text = v_InstanceName;
                        frm_xANC350010.Tag = v_InstanceName;
                        // Application.Run makes this form the main window of a message loop on the
                        // current thread, and the call returns only after the form closes.
                        Application.Run(frm_xANC350010);
                    }
                }
                else
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            else
            {
                MessageBox.Show("Este usuario no tiene permisos para ejecutar el Monitor de Solicitudes SAT", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Inicia el monitor del SAT. Para revisar las solicitudes por UUID y soporte para los WS
        /// </summary>
        /// <param name="ParameterList"></param>
        private void performMonitorSATWS(List<String> ParameterList)
        {
            // A null permission array returns without a message.
            var PermisosAuditaNET = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
            if (PermisosAuditaNET == null)
            {
                return;
            }
            // Entry 6 of the permission array must be true, as in performMonitorSAT.
            if (PermisosAuditaNET[6])
            {
                // Same positional parameters as performMonitorSAT: 0 LoadByUser, 1 AutoStart, 2
                // document number, 3 cancelled search (default 1), here for the xANC350011 form.
                if (m_ParameterList != null)
                {
                    var frm_xANC350010 = new xANC350011();
                    frm_xANC350010.LoadByUser = ParameterList[0].ToString() == "1";
                    frm_xANC350010.AutoStart = ParameterList[1].ToString() == "1";

                    if (ParameterList.Count > 2)
                    {
                        frm_xANC350010.NumDoc_Solicitud = Convert.ToInt32(ParameterList[2].ToString());
                    }

                    if (ParameterList.Count > 3)
                    {
                        frm_xANC350010.BusquedaCancelado = Convert.ToInt32(ParameterList[3].ToString());
                    }
                    else
                    {
                        frm_xANC350010.BusquedaCancelado = 1;
                    }

                    var cls_proceso = new CLS_SATWSProcess();
                    // Builds the same title as performMonitorSAT; a null or empty instance name
                    // skips showing the form.
                    var v_InstanceName = cls_proceso.CreateTagForm("Monitor Solicitudes SAT (WS)", CONFIG.ProjectCode);

                    if (!string.IsNullOrEmpty(v_InstanceName))
                    {
                        frm_xANC350010.Text = v_InstanceName;
                        frm_xANC350010.Tag = v_InstanceName;
                        // Blocks in a message loop on this thread until the monitor form closes.
                        Application.Run(frm_xANC350010);
                    }
                }
                else
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            else
            {
                MessageBox.Show("Este usuario no tiene permisos para ejecutar el Monitor de Solicitudes SAT", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Inicia el monitor multiempresa del SAT. Para revisar las solicitudes por UUID y soporte para los WS
        /// </summary>
        /// <param name="ParameterList"></param>
        private void performMonitorSATMultiempresa(List<String> ParameterList)
        {
            // A null permission array returns without a message, and entry 6 must be true to
            // continue.
            var PermisosAuditaNET = new CLS_PermissionBAL().GetUserPermissionsOverAuditaNet();
            if (PermisosAuditaNET == null)
            {
                return;
            }
            if (PermisosAuditaNET[6])
            {
                if (m_ParameterList != null)
                {
                    var frm_xANC350010 = new xANC450010();
                    // This form has no document number, so position 2 holds the cancelled-search
                    // value (default 1 when absent), unlike the other two monitors, where it is
                    // position 3.
                    frm_xANC350010.LoadByUser = ParameterList[0].ToString() == "1";
                    frm_xANC350010.AutoStart = ParameterList[1].ToString() == "1";

                    if (ParameterList.Count > 2)
                    {
                        // Non-numeric text at position 2 makes Convert.ToInt32 throw
                        // FormatException.
                        frm_xANC350010.BusquedaCancelado = Convert.ToInt32(ParameterList[2].ToString());
                    }
                    else
                    {
                        frm_xANC350010.BusquedaCancelado = 1;
                    }

                    var cls_proceso = new CLS_SATWSProcess();
                    // The instance name uses the fixed text "Multiempresa" in place of the project
                    // code.
                    var v_InstanceName = cls_proceso.CreateTagForm("Monitor Solicitudes SAT (WS)", "Multiempresa");

                    if (!string.IsNullOrEmpty(v_InstanceName))
                    {
                        frm_xANC350010.Text = v_InstanceName;
                        frm_xANC350010.Tag = v_InstanceName;
                        // Runs the form's message loop until it closes; nothing is shown if the
                        // instance name is empty.
                        Application.Run(frm_xANC350010);
                    }
                }
                else
                {
                    MessageBox.Show("No se recibieron todos los parámetros necesarios", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            else
            {
                MessageBox.Show("Este usuario no tiene permisos para ejecutar el Monitor de Solicitudes SAT", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        #endregion
    }
}
