/*
 * Checks the RFCs of a company's suppliers and clients against Articles 69 and 69B, exports the
 * results and emails them. ValidateGeneralArticulo69ByList reads the RFCs from the database and
 * sends them to VerificaRFC69 in comma-joined batches of 1000. It then loads the internal result
 * list and any related invoices into dsVALIDATIONS. ValidateIndividualArticulo69 instead queries a
 * web service once for each line typed in textBoxListaEFC and builds its own table.
 * SendEmailResult reads dtRFCsInternos, so it needs a general run first. Both runs share
 * dsVALIDATIONS, ValidarDatatable, dtFACTURAS and the progress and cancel flags.
 */
#region USING DIRECTIVES

using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraExport;
using DevExpress.XtraPrinting;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;

#endregion


namespace AuditaNET.Forms.Articulo69
{
    // ReSharper disable once InconsistentNaming
    public partial class xANP200111 : XtraForm
    {
        /// <summary>
        /// Runs the full verification and reports progress through Total_A_Verificar and
        /// Total_Encontrado. It ends by setting VerificacionFinalizada and re-enabling
        /// bbtnConsultar. Its Invoke calls mean it may run off the UI thread.
        /// </summary>
        private void ValidateGeneralArticulo69ByList()
        {
            // Counts the RFC rows read. contadorExterno adds up the counts that VerificaRFC69
            // returns for each batch.
            var contadorInterno = 0;
            var contadorExterno = 0;
            // Stays "OK" when the run is logged to GuardarBitacoraVerificacion. It is replaced
            // with a summary only after that call.
            MensajeVerificacion = "OK";
            var dtRFCsListos = new DataTable();
            Lista_RFCs = string.Empty;

            // The grid's data source is cleared through Invoke so the change runs on the control's
            // UI thread while the tables behind it are rebuilt.
            gridControl1.Invoke(new Action(delegate
            {
                gridControl1.DataSource = null;
            }));
            var response = new Articulo69response();
            var company = new CLS_gMaestraSAT_BAL();
                      
            // Declared outside the try so the catch block can put the last batch string into the
            // error email.
            var rfc = "";
            try
            {
                // Old invoices are cleared here, but dtFACTURAS is refilled only when boletinados
                // exist and VerRelacion is Yes. Otherwise this empty table is what gets added to
                // dsVALIDATIONS.
                if (dtFACTURAS != null)
                    dtFACTURAS.Clear();

                var loVerificar = new CLS_Articulo69BAL();

                if (comboBoxEditOrigen.EditValue.ToString() != "Todos")
                    dtRFCsListos = loVerificar.GetSuppliersOrClient(comboBoxEditOrigen.EditValue.ToString());
                else
                {
                    dtRFCsListos = loVerificar.GetSuppliersAndClient();
                }


                var service = new FacturakService();

                if (dtBOLETINADOS != null)
                    dtBOLETINADOS.Clear();
                if (dtRFCsInternos != null)
                    dtRFCsInternos.Clear();
                // With no RFCs to check, the method skips everything below and only marks the run
                // as finished.
                if (dtRFCsListos != null
                    && dtRFCsListos.Rows.Count > 0)
                {
                    loVerificar.DeleteRFC();
                    Total_A_Verificar = dtRFCsListos.Rows.Count;
                    // Batch size. RFCs are joined with commas until 1000 are collected, then the
                    // batch is verified and the string is reset. For example, 2500 rows give
                    // batches of 1000 and 1000, and the 500 left over are sent after the loop.
                    var topN = 1000;
                    var grupo = 0;
                    contadorInterno = 0;
                    rfc = "";

                    Total_A_Verificar = dtRFCsListos.Rows.Count;

                    foreach (DataRow row in dtRFCsListos.Rows)
                    {
                        contadorInterno++;
                        grupo++;
                        // Progress counter of the rows read so far. It is not the number of hits.
                        Total_Encontrado = contadorInterno;
                        // The first RFC of a batch is taken as is. Later ones are appended after a
                        // comma, so a batch reads like "A,B,C" with no trailing comma.
                        if (rfc.Trim() == "")
                            rfc = row["RFC"].ToString();
                        else
                            rfc = string.Format("{0},{1}", rfc, row["RFC"]);

                        if (grupo == topN)
                        {
                            CLS_EventLog.AppendToLogFile(string.Format("RFC: {0}", rfc));
                            contadorExterno += VerificaRFC69(rfc, dtRFCsListos);
                            CLS_EventLog.AppendToLogFile(string.Format("Encontrados: {0}", contadorExterno));
                            grupo = 0;
                            rfc = "";
                        }                      
                    }
                    // Sends the RFCs collected since the last full batch. grupo was reset to 0 at
                    // every full batch, so it is always below topN here.
                    if (grupo < topN)
                    {
                        contadorExterno += VerificaRFC69(rfc, dtRFCsListos);
                        grupo = 0;
                    }

                    // Passed to GetListaRFC2 as true only when JustNew is TypeMail.JustNew.
                    var xJustNew = JustNew == TypeMail.JustNew;
                    // Related invoices are fetched only when at least one boletinado row exists
                    // and the relation view is on. The first argument is 0 for the current article
                    // 0 and 1 for any other.
                    if (dtBOLETINADOS != null && dtBOLETINADOS.Rows.Count > 0 &&
                        VerRelacion == VerRelacionType.Yes)
                        dtFACTURAS = loVerificar.GetRelatedInvoicesCallBack(
                            (int)CurrentArticle == 0 ? 0 : 1,
                            comboBoxEditOrigen.SelectedIndex,false);

                    dtRFCsInternos = loVerificar.GetListaRFC2(xJustNew);

                    // These two RFC values are left out of the result. When no row is left, an
                    // empty copy with the same columns is used, because CopyToDataTable throws
                    // on an empty row set.
                    var rowRFCInternos = dtRFCsInternos.Select("RFC <> 'XAXX010101000' and RFC <> 'XEXX010101000'");
                    if (rowRFCInternos != null && rowRFCInternos.Length > 0)
                        dtRFCsInternos = rowRFCInternos.CopyToDataTable();
                    else
                        dtRFCsInternos = dtRFCsInternos.Clone();

                    // Done after the two generic RFCs are filtered out, so the extra columns are
                    // found on the table that is bound later.
                    FindExtraColumns(dtRFCsInternos);
                    // ValidarDatatable is false only before the first run. Later runs must first
                    // drop the old "Facturas" relation, because a DataSet refuses to remove a
                    // table that takes part in a relation. Then the old tables go.
                    if (ValidarDatatable)
                    {
                        if (dsVALIDATIONS.Relations.Contains("Facturas"))
                            dsVALIDATIONS.Relations.Remove("Facturas");
                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                        if (dsVALIDATIONS.Tables.Contains("Facturas"))
                            dsVALIDATIONS.Tables.Remove("Facturas");

                        // The table names must match the names that are looked up and removed on
                        // the next run. They also must not clash with any table still in
                        // dsVALIDATIONS, or Tables.Add throws.
                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                    }
                    else
                    {
                        // First run: there is no relation yet, so only tables with the same names
                        // are removed before these are added. The flag is then set so later runs
                        // take the branch above.
                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                        if (dsVALIDATIONS.Tables.Contains("Facturas"))
                            dsVALIDATIONS.Tables.Remove("Facturas");

                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                        ValidarDatatable = true;
                    }

                    // The relation links each internal RFC row to its invoices by the RFC column.
                    // With createConstraints false, duplicate parent RFCs or invoice RFCs missing
                    // from the parent table do not throw.
                    if (VerRelacion == VerRelacionType.Yes)
                    {
                        var myRelation =
                            new DataRelation("Facturas", dtRFCsInternos.Columns["RFC"], dtFACTURAS.Columns["RFC"],
                                false);
                        dsVALIDATIONS.Relations.Add(myRelation);
                    }

                    labelControlDateVerification.Invoke(new Action(delegate
                    {
                        // 12-hour clock with an AM/PM designator, for example "05/03/2024 02:07:09
                        // PM" style.
                        labelControlDateVerification.Text = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt");
                    }));

                    // Lista_RFCs was emptied at the start, so any value it holds here was set by
                    // calls made during this run.
                    GuardarBitacoraVerificacion(contadorInterno, contadorExterno, Lista_RFCs, MensajeVerificacion,
                        "Verificacion");
                    // The summary shows the RFCs read and the rows left in dtRFCsInternos after
                    // the two generic RFCs were filtered out.
                    MensajeVerificacion = string.Format("RFC verificados: {0}{1}Encontrados: {2}", dtRFCsListos.Rows.Count,
                        Environment.NewLine, dtRFCsInternos.Rows.Count);
                    bbtnConsultar.Enabled = true;
                    VerificacionFinalizada = true;

                    // The message box appears only if Abort raises ThreadAbortException on this
                    // thread, that is, when hilo1 is the thread running this method. Under .NET
                    // Framework that exception is raised again at the end of the catch block.
                    if (CancelarVerificacion)
                    {
                        try
                        {
                            hilo1.Abort();
                        }
                        catch (ThreadAbortException)
                        {
                            MessageBox.Show("La verificación a sido cancelado ", "Cancelar", MessageBoxButtons.OK,
                                MessageBoxIcon.Information);
                        }
                    }
                }
                else
                {
                    bbtnConsultar.Enabled = true;
                    VerificacionFinalizada = true;
                }
            }
            catch (Exception ex)
            {
                // In interactive mode the error is only shown. In automatic mode it is logged and
                // emailed with the batch being built, and the run is flagged as cancelled and
                // finished.
                if (AutoVerify == AutoStart.No)
                {
                    MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
                }
                else
                {
                    SaveLog("ERROR", ex.Message);
                    SendMailError("Ocurrio un error durante la verificación: " + rfc + CONFIG.ProjectName, ex.Message);
                    CancelarVerificacion = true;
                    VerificacionFinalizada = true;
                }
            }
        }

        /// <summary>
        /// Emails the not-yet-investigated rows of dtRFCsInternos as an .xls attachment. The
        /// message body comes from the article's template. Nothing is sent when the SMTP login is
        /// empty or equal to the fixed default login. Any failure is rethrown with a
        /// "SendEmailResult:" prefix.
        /// </summary>
        private void SendEmailResult()
        {
            try
            {
                var emp = new CLS_CompaniaBAL();
                // CompanyInfo supplies the company RFC used in the attachment's file name.
                CompanyInfo = emp.GetCompaniaInfo();

                var ec = new CLS_EstuderConfigurationInfo();
                var bal = new CLS_ClientConfiguration();

                // ec supplies the login check and the recipients. smtp1, read again from the same
                // configuration, supplies the server settings for sending.
                ec = bal.GetConfig();
                var loArticulo69 = new CLS_Articulo69BAL();
                var loArticulo69B = new CLS_Articulo69B_BAL();
                if (ec.SmtpLogin != "reportes@empresa.example" &&
                    !string.IsNullOrEmpty(ec.SmtpLogin))
                {
                    var bal1 = new CLS_ClientConfiguration();
                    var smtp1 = bal1.GetConfig();
                    var toFolio = string.Empty;
                    // Only rows whose investigation status is empty or null are reported.
                    var dtRFCs = dtRFCsInternos.Select("EstatusInvestigacion = '' or EstatusInvestigacion is null");
                    var dtNvo = new DataTable();

                    // Article 0 uses the 69 layout, with message, person and date columns. Any
                    // other article uses the 69B layout, with the presumed, disproved and
                    // definitive SAT/DOF info and date columns.
                    if ((int)CurrentArticle == 0)
                    {
                        // Columns added by name only are string columns, so each copied value is
                        // stored as its text form.
                        dtNvo.Columns.Add("ID");
                        dtNvo.Columns.Add("RFC");
                        dtNvo.Columns.Add("RazonSocial");
                        dtNvo.Columns.Add("Tipo");
                        dtNvo.Columns.Add("IsArticulo69");
                        dtNvo.Columns.Add("EstatusInvestigacion");
                        dtNvo.Columns.Add("Message");
                        dtNvo.Columns.Add("Persona");
                        dtNvo.Columns.Add("FechaInicial");
                        dtNvo.Columns.Add("FechaPublicacion");
                        dtNvo.Columns.Add("Origen");
                        dtNvo.Columns.Add("Marcar");
                        // The loop copies only the listed columns. Every one of them must exist in
                        // dtRFCsInternos, or the indexer throws and the whole send fails.
                        if (dtRFCs != null && dtRFCs.Length > 0)
                            foreach (DataRow row in dtRFCs)
                            {
                                var dr = dtNvo.NewRow();
                                dr["ID"] = row["ID"];
                                dr["RFC"] = row["RFC"];
                                dr["RazonSocial"] = row["RazonSocial"];
                                dr["Tipo"] = row["Tipo"];
                                dr["IsArticulo69"] = row["IsArticulo69"];
                                dr["EstatusInvestigacion"] = row["EstatusInvestigacion"];
                                dr["Message"] = row["Message"];
                                dr["Persona"] = row["Persona"];
                                dr["FechaInicial"] = row["FechaInicial"];
                                dr["FechaPublicacion"] = row["FechaPublicacion"];
                                dr["Origen"] = row["Origen"];
                                dr["Marcar"] = row["Marcar"];
                                dtNvo.Rows.Add(dr);
                            }
                    }
                    else
                    {
                        dtNvo.Columns.Add("ID");
                        dtNvo.Columns.Add("RFC");
                        dtNvo.Columns.Add("RazonSocial");
                        dtNvo.Columns.Add("Tipo");
                        dtNvo.Columns.Add("InfoSATpresunto");
                        dtNvo.Columns.Add("InfoDOFpresunto");
                        dtNvo.Columns.Add("InfoDesvirtuaron");
                        dtNvo.Columns.Add("InfoDefinitivo");
                        dtNvo.Columns.Add("FechaSATpresunto");
                        dtNvo.Columns.Add("FechaDOFpresunto");
                        dtNvo.Columns.Add("FechaSATdesvirtuaron");
                        dtNvo.Columns.Add("FechaDOFdesvirtuaron");
                        dtNvo.Columns.Add("FechaSATdefinitivo");
                        dtNvo.Columns.Add("FechaDOFdefinitivo");
                        dtNvo.Columns.Add("IsArticulo69");
                        dtNvo.Columns.Add("EstatusInvestigacion");
                        dtNvo.Columns.Add("Origen");
                        dtNvo.Columns.Add("Marcar");
                        if (dtRFCs != null && dtRFCs.Length > 0)
                            foreach (DataRow row in dtRFCs)
                            {
                                var dr = dtNvo.NewRow();
                                dr["ID"] = row["ID"];
                                dr["RFC"] = row["RFC"];
                                dr["RazonSocial"] = row["RazonSocial"];
                                dr["Tipo"] = row["Tipo"];
                                dr["InfoSATpresunto"] = row["InfoSATpresunto"];
                                dr["InfoDOFpresunto"] = row["InfoDOFpresunto"];
                                dr["InfoDesvirtuaron"] = row["InfoDesvirtuaron"];
                                dr["InfoDefinitivo"] = row["InfoDefinitivo"];
                                dr["FechaSATpresunto"] = row["FechaSATpresunto"];
                                dr["FechaDOFpresunto"] = row["FechaDOFpresunto"];
                                dr["FechaSATdesvirtuaron"] = row["FechaSATdesvirtuaron"];
                                dr["FechaDOFdesvirtuaron"] = row["FechaDOFdesvirtuaron"];
                                dr["FechaSATdefinitivo"] = row["FechaSATdefinitivo"];
                                dr["FechaDOFdefinitivo"] = row["FechaDOFdefinitivo"];
                                dr["IsArticulo69"] = row["IsArticulo69"];
                                dr["EstatusInvestigacion"] = row["EstatusInvestigacion"];
                                dr["Origen"] = row["Origen"];
                                dr["Marcar"] = row["Marcar"];
                                dtNvo.Rows.Add(dr);
                            }
                    }


                    // Nothing is built or sent when no row is pending, so an empty report is never
                    // mailed.
                    if (dtNvo != null && dtNvo.Rows.Count > 0)
                    {
                        // The HTML body comes from the article-specific template, filled from the
                        // same table that is attached.
                        toFolio = (int)CurrentArticle == 0
                            ? loArticulo69.GetPlantillaArticulo69(dtNvo)
                            : loArticulo69B.GetPlantillaArticulo69B(dtNvo);
                        var slip = (int)CurrentArticle == 0
                            ? "Reporte de Estados de RFCs bajo el Articulo 69"
                            : "Reporte de Estados de RFCs bajo el Articulo 69B";
                        // The date parts are not zero-padded, so different times can give the same
                        // name. For example, month 1 day 12 and month 11 day 2 both produce "112".
                        // The file goes under the working directory's Temp folder.
                        var FileName = string.Format("{0}{1}{2}_{3}{4}{5}{6}{7}{8}.xls", Environment.CurrentDirectory,
                            @"\Temp\", CompanyInfo.Rfc, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day,
                            DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);

                        CLS_Excel.Save2ExcelFile(dtNvo, FileName);
                        var lsAdjuntos = new List<string>();
                        lsAdjuntos.Add(FileName);

                        var lsDestinies = new List<string>();
                        // AdministratorEmail may hold several addresses separated by ';'. Each
                        // piece becomes a recipient. When it is empty, the mail goes to the SMTP
                        // login itself.
                        if (!string.IsNullOrEmpty(ec.AdministratorEmail.ToString()))
                        {
                            foreach (var add in ec.AdministratorEmail.ToString().Split(';'))
                                lsDestinies.Add(add);
                        }
                        else
                            lsDestinies.Add(ec.SmtpLogin.ToString());

                        // The template text is the body and slip is both the subject and the
                        // title. The temp file is attached and then deleted after sending.
                        CLS_Email.SendEmailMessage(smtp1.SmtpServer, smtp1.SmtpPort, smtp1.SmtpLogin, smtp1.SmtpPass,
                            smtp1.SmtpLogin, slip, lsDestinies,
                            slip, toFolio, false, true, lsAdjuntos, smtp1.SmtpSSL);
                        try
                        {
                            // A failed delete is ignored so that a mail already sent is not
                            // reported as an error.
                            if (File.Exists(FileName))
                                File.Delete(FileName);
                        }
                        catch
                        {
                            //eat exception
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SendEmailResult: " + ex.Message);
            }
        }

        /// <summary>
        /// Checks each line of textBoxListaEFC against the web service, one RFC per call. Hits get
        /// full detail rows and misses get a row marked with mensajeResultOK. The table is bound
        /// into dsVALIDATIONS as "RFCExternos", replacing any general-run tables. On error, the RFC
        /// list and the last stage reached go to a Logws text file.
        /// </summary>
        private void ValidateIndividualArticulo69()
        {
            var contadorInterno = 0;
            // Counts the non-empty lines sent to the service. contadorInterno counts those the
            // service reports under Article 69.
            var i18 = 0;
            // Builds a quoted list of the RFCs found, for the log. For example, hits A and B give
            // "'A','B'".
            var xRFC2 = string.Empty;
            var Message = "OK";


            gridControl2.DataSource = null;

            Articulo69response response;

            // Stage marker written to the error log as Aux. It records the last step reached: 1
            // after the service call, 2 to 8 while the row is filled, and 9 after the loop.
            var xRegistros = 0;

            try
            {
                var loArticulo69 = new CLS_Articulo69BAL();
                // Splits only on "\r\n". Lines are not trimmed, so surrounding spaces, or a lone
                // "\n", stay in the RFC sent to the service.
                var LineList = textBoxListaEFC.Text.Split(new[] {"\r\n"}, StringSplitOptions.None);
                var service = new FacturakService();
                var xdtRFCsListos = (DataTable) gridControl2.DataSource;
                // Clone copies only the columns of dtBOLETINADOS, so the individual table starts
                // empty with the same layout.
                dtBOLETINADOSIndividual = dtBOLETINADOS.Clone();

                if (xdtRFCsListos != null)
                    xdtRFCsListos.Clear();
                if (dtBOLETINADOSIndividual != null)
                    dtBOLETINADOSIndividual.Clear();

                if (LineList != null && LineList.Length > 0)
                {
                    Total_A_Verificar = LineList.Length;
                    i18 = 0;
                    var xDatosXML = new StringBuilder();
                    foreach (var xLine in LineList)
                        if (string.IsNullOrEmpty(xLine))
                        {
                            // Blank lines, including the one after a trailing line break, are
                            // removed from the progress total and are never sent.
                            Total_A_Verificar--;
                        }
                        else
                        {
                            i18++;
                            Total_Encontrado = i18;
                            var xRFC = xLine;
                            RFC_Activo = xLine;
                            response = service.ValidateArticulo69Ex(xRFC);
                            xRegistros = 1;
                            if (response != null && response.IsArticulo69)
                            {
                                contadorInterno++;
                                // The start date goes through ValidarFecha before conversion.
                                // ValidarRFC's return value becomes the row's ID.
                                var idInfo = loArticulo69.ValidarRFC(response.RFC, response.Tipo,
                                    Convert.ToDateTime(ValidarFecha(response.FechaInicial.ToString())));

                                var dtFaltantes = loArticulo69.ValidarEstatusRFC(response.RFC,
                                    comboBoxEditorigenindividual.SelectedIndex);

                                // Adds to the result table any extra columns from dtFaltantes. The
                                // returned list tells RowSetValuesFromRow which values to copy
                                // later.
                                var lstAtributosAdicionales =
                                    CreateNewColumnsInTable(dtFaltantes, dtBOLETINADOSIndividual, true);

                                xRegistros = 2;

                                var row_BOLETINADOS = dtBOLETINADOSIndividual.NewRow();

                                row_BOLETINADOS["Marcar"] = false;
                                row_BOLETINADOS["ID"] = idInfo;
                                row_BOLETINADOS["RFC"] = response.RFC;
                                row_BOLETINADOS["RazonSocial"] = response.RazonSocial;
                                row_BOLETINADOS["Tipo"] = response.Tipo;
                                row_BOLETINADOS["Message"] = response.Message;
                                row_BOLETINADOS["Persona"] = response.Persona;

                                var Newdate = Convert.ToDateTime(ValidarFecha(response.FechaInicial.ToString()));
                                // Dates in the year 2000 or earlier are left unset (DBNull), so
                                // default or minimum dates never show. The format uses a 24-hour
                                // hour without padding.
                                if (Newdate.Year > 2000)
                                    row_BOLETINADOS["FechaInicial"] =
                                        Newdate.ToString("yyyy-MM-dd H:mm:ss");


                                xRegistros = 3;
                                Newdate = Convert.ToDateTime(ValidarFecha(response.FechaPublicacion.ToString()));
                                if (Newdate.Year > 2000)
                                    row_BOLETINADOS["FechaPublicacion"]
                                        = Newdate.ToString("yyyy-MM-dd H:mm:ss");

                                xRegistros = 4;
                                // The SAT and DOF change dates are optional. Each is normalised by
                                // ValidarFecha and then parsed by ValidarFecha2, and like the
                                // other dates it is kept only after the year 2000.
                                if (!string.IsNullOrEmpty(response.Fha_Cambio_SAT))
                                {
                                    var xDate = ValidarFecha(response.Fha_Cambio_SAT.ToString());
                                    Newdate = ValidarFecha2(xDate);
                                    if (Newdate.Year > 2000)
                                        row_BOLETINADOS["FechaListaSAT"] = ValidarFecha2(xDate)
                                            .ToString("yyyy-MM-dd H:mm:ss");
                                }

                                xRegistros = 5;
                                if (!string.IsNullOrEmpty(response.Fha_Cambio_Doc))
                                {
                                    var xDate = ValidarFecha(response.Fha_Cambio_Doc.ToString());
                                    Newdate = ValidarFecha2(xDate);
                                    if (Newdate.Year > 2000)
                                        row_BOLETINADOS["FechaActualizacionLista"] = ValidarFecha2(xDate)
                                            .ToString("yyyy-MM-dd H:mm:ss");
                                }

                                xRegistros = 6;
                                row_BOLETINADOS["IsArticulo69"] = response.IsArticulo69;
                                // Takes the investigation status from the first stored status row,
                                // or an empty string when none exists.
                                row_BOLETINADOS["EstatusInvestigacion"] = dtFaltantes != null && dtFaltantes.Rows.Count > 0
                                    ? dtFaltantes.Rows[0]["EstatusInvestigacion"].ToString()
                                    : "";

                                row_BOLETINADOS["Origen"] =
                                    loArticulo69.ValidarOrigenRFC(xRFC);

                                xRegistros = 7;
                                if (string.IsNullOrEmpty(xRFC2))
                                    xRFC2 = "'" + xRFC + "'";
                                else
                                    xRFC2 = xRFC2 + ",'" + xRFC + "'";

                                // Extra attribute values are copied only when a stored status row
                                // exists. Otherwise the added columns stay empty.
                                if (dtFaltantes != null && dtFaltantes.Rows.Count > 0)
                                    RowSetValuesFromRow(dtFaltantes.Rows[0], row_BOLETINADOS, lstAtributosAdicionales);

                                dtBOLETINADOSIndividual.Rows.Add(row_BOLETINADOS);
                                xRegistros = 8;
                            }
                            else
                            {
                                // Misses keep only the RFC and the mensajeResultOK text. Their
                                // stored record is deleted and the RFC is added, unquoted and
                                // comma-separated, to LRFC_TMP.
                                var row_BOLETINADOS = dtBOLETINADOSIndividual.NewRow();

                                row_BOLETINADOS["Marcar"] = false;
                                row_BOLETINADOS["RFC"] = xRFC;
                                row_BOLETINADOS["Tipo"] = mensajeResultOK;
                                dtBOLETINADOSIndividual.Rows.Add(row_BOLETINADOS);

                                loArticulo69.DeleteByRFC(xRFC);
                                if (string.IsNullOrEmpty(LRFC_TMP)) LRFC_TMP = xRFC;
                                else LRFC_TMP = LRFC_TMP + "," + xRFC;
                            }

                            // Cancellation is checked after each line is handled, so the current
                            // RFC is always finished first. Message "Cancelado" is then what gets
                            // logged.
                            if (CancelarVerificacion)
                            {
                                Message = "Cancelado";
                                break;
                            }
                        }

                    xRegistros = 9;
                    // The invoice lookup uses the individual origin combo. It runs only when at
                    // least one row was produced.
                    if (dtBOLETINADOSIndividual != null && dtBOLETINADOSIndividual.Rows.Count > 0)
                        dtFACTURAS = loArticulo69.GetRelatedInvoicesCallBack(
                            (int)CurrentArticle == 0 ? 0 : 1, 
                            comboBoxEditorigenindividual.SelectedIndex,false);

                    // After the first run, the relation is dropped before any table is removed.
                    // "RFCInternos" is removed as well, so the general and individual results are
                    // never both in dsVALIDATIONS.
                    if (ValidarDatatable)
                    {
                        if (dsVALIDATIONS.Relations.Contains("Facturas"))
                            dsVALIDATIONS.Relations.Remove("Facturas");
                        if (dsVALIDATIONS.Tables.Contains("RFCExternos"))
                            dsVALIDATIONS.Tables.Remove("RFCExternos");
                        if (dsVALIDATIONS.Tables.Contains("Facturas"))
                            dsVALIDATIONS.Tables.Remove("Facturas");
                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                            dsVALIDATIONS.Tables.Remove("RFCInternos");

                        dtBOLETINADOSIndividual.TableName = "RFCExternos";
                        dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                    }
                    else
                    {
                        dtBOLETINADOSIndividual.TableName = "RFCExternos";
                        dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);
                        // On the first run, the invoices table is named "Facturas", as in later
                        // runs.
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                        ValidarDatatable = true;
                    }

                    // The relation joins the individual rows to their invoices by RFC, with no
                    // constraints created.
                    if (VerRelacion == VerRelacionType.Yes)
                    {
                        var myRelation =
                            new DataRelation("Facturas", dtBOLETINADOSIndividual.Columns["RFC"],
                                dtFACTURAS.Columns["RFC"], false);
                        dsVALIDATIONS.Relations.Add(myRelation);
                    }

                    // Logs the lines processed, the hits and the quoted hit list. Message is "OK",
                    // or "Cancelado" when the loop stopped early.
                    GuardarBitacoraVerificacion(i18, contadorInterno, xRFC2, Message, "Verificacion");
                    labelControlDateVerification.Invoke(new Action(delegate
                    {
                        labelControlDateVerification.Text = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt");
                    }));
                }

                bbtnConsultar.Enabled = true;
                VerificacionFinalizada = true;

                if (CancelarVerificacion)
                {
                    try
                    {
                        hilo1.Abort();
                    }
                    catch (ThreadAbortException)
                    {
                        MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
                    }
                }
            }
            catch (Exception ex)
            {
                var compania = new CLS_CompaniaBAL();
                var empresa = new CLS_CompaniaInfo();
                empresa = compania.GetCompaniaInfo();

                // Builds a comma list of every line for the log. datos starts as "" and grows to
                // ",A,B". Split always returns at least one element, so there is always a leading
                // comma for Substring to drop, giving "A,B".
                var _LineList = textBoxListaEFC.Text.Split(new[] {"\r\n"}, StringSplitOptions.None);
                var datos = "";
                foreach (var xLine in _LineList)
                {
                    datos = datos + "," + xLine;
                }

                datos = datos.Substring(1, datos.Length - 1);

                var xLogWS = new StringBuilder();
                // Records the company RFC, the user, the error, the failing method name, the RFCs
                // entered and xRegistros as Aux, so the log shows how far processing got.
                xLogWS.AppendLine(string.Format(
                    "RFCEmpresa: {0}  FechayHora: {1}  Usuario: {2}  Excepcion: {3}   Metodo: WS,{4}   Parametros: RFCs|{5} Aux:{6}",
                    empresa.Rfc.ToString(), DateTime.Now.Date, SystemInformation.UserName,
                    ex.Message.ToString(), ex.TargetSite.Name.ToString(), datos, xRegistros));

                try
                {
                    // The file name has the user's initials, an unpadded date and a zero-padded
                    // 24-hour time. A failure to write the log is ignored.
                    CLS_FileAccess.WriteTextFile(string.Format("Logws_{0}_{1}{2}{3}_{4}{5}{6}.txt",
                            gUsuario.Iniciales, DateTime.Now.Date.Year, DateTime.Now.Date.Month,
                            DateTime.Now.Date.Day, DateTime.Now.Hour.ToString("D2"), DateTime.Now.Minute.ToString("D2"),
                            DateTime.Now.Second.ToString("D2")),
                        xLogWS.ToString());
                }
                catch
                {
                    //eat exception
                }
            }
        }

        /// <summary>
        /// Fires a background callback with the step name "CARGARCOMBOFILTROS". The filter combos
        /// are loaded by whichever handler reacts to that step.
        /// </summary>
        private void CargarComboFiltros()
        {
            CallBack.FireEvent(new CLS_BackgroundResponseInfo
            {
                StepCustom = "CARGARCOMBOFILTROS"
            });
        }

        /// <summary>
        /// Exports a grid, including its detail view, to a file. Both views are set to expand every
        /// detail and group so nested rows are written too. The export is WYSIWYG and uses cell
        /// display text. Only an exact lower-case ".xlsx" extension selects XLSX. Any other
        /// extension, including ".XLSX", is written as XLS. When OpenFile is true, the file opens
        /// in its associated program.
        /// </summary>
        private void ExportToExcel(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView,
            DevExpress.XtraGrid.Views.Grid.GridView DataViewDetail, DevExpress.XtraGrid.GridControl GridC,
            bool AutoSize, bool OpenFile = true)
        {
            try
            {
                DataView.OptionsPrint.PrintFooter = false;
                DataView.OptionsPrint.UsePrintStyles = false;
                DataView.OptionsPrint.AutoWidth = AutoSize;
                DataView.OptionsPrint.ExpandAllDetails = true;
                DataView.OptionsPrint.ExpandAllGroups = true;
                DataView.OptionsBehavior.AutoPopulateColumns = true;
                DataView.BorderStyle = BorderStyles.Flat;

                DataViewDetail.OptionsPrint.PrintFooter = false;
                DataViewDetail.OptionsPrint.UsePrintStyles = false;
                DataViewDetail.OptionsPrint.AutoWidth = AutoSize;
                DataViewDetail.OptionsPrint.ExpandAllDetails = true;
                DataViewDetail.OptionsPrint.ExpandAllGroups = true;
                DataViewDetail.OptionsBehavior.AutoPopulateColumns = true;
                DataViewDetail.BorderStyle = BorderStyles.Flat;

                var xOptions = new XlsxExportOptionsEx(TextExportMode.Text);
                xOptions.ExportType = DevExpress.Export.ExportType.WYSIWYG;
                xOptions.ExportMode = XlsxExportMode.SingleFile;
                xOptions.SuppressMaxRowsWarning = true;

                // The extension check is case-sensitive, so "Report.XLSX" takes the XLS path.
                if (new FileInfo(FileName).Extension == ".xlsx")
                    GridC.ExportToXlsx(
                        FileName,
                        xOptions
                    );
                else
                {
                    var xOptionsXls = new XlsExportOptionsEx();
                    xOptionsXls.ExportType = DevExpress.Export.ExportType.WYSIWYG;
                    GridC.ExportToXls(
                        FileName,
                        xOptionsXls
                    );
                }

                if (OpenFile)
                {
                    // Opens the file with the program registered for its extension, then confirms
                    // the export.
                    Process.Start(FileName);
                    MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExportToExcel: {0}", ex.Message));
            }
        }


        /// <summary>
        /// Writes only the master view, and only to files whose extension is exactly ".xlsx". Any
        /// other extension returns without writing a file or raising an error. It never opens the
        /// file.
        /// </summary>
        private void ExportToExcel(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView,
            DevExpress.XtraGrid.GridControl GridC, bool AutoSize)
        {
            try
            {
                var nor = new FileInfo(FileName).Extension;

                DataView.OptionsPrint.PrintFooter = false;
                DataView.OptionsPrint.UsePrintStyles = false;
                DataView.OptionsPrint.AutoWidth = AutoSize;
                DataView.OptionsPrint.ExpandAllDetails = true;
                DataView.OptionsPrint.ExpandAllGroups = true;
                DataView.OptionsBehavior.AutoPopulateColumns = true;
                DataView.BorderStyle = BorderStyles.Flat;

                // TextExportMode.Text writes each cell's displayed text instead of its underlying
                // value.
                var xOptions = new XlsxExportOptions(TextExportMode.Text);
                xOptions.ExportMode = XlsxExportMode.SingleFile;
                if (nor == ".xlsx")
                    GridC.ExportToXlsx(
                        FileName,
                        xOptions
                    );
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExportToExcel: {0}", ex.Message));
            }
        }
    }
}
