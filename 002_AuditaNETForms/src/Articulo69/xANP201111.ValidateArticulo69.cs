/*
 * Runs the RFC verification and status workflow of a form that works on either Articulo69 or
 * Articulo69B data, chosen by CurrentArticle. The validate methods fetch flagged RFCs from the
 * business layer and load them into tables of the shared dsVALIDATIONS set: RFCInternos for the
 * full run and RFCExternos for a typed list. They then write a history record through
 * GuardarBitacoraVerificacion and set the Total_A_Verificar, Total_Encontrado and
 * VerificacionFinalizada fields that report progress. ActualizarEstatus changes the investigation
 * status of checked rows and reloads the grids, and SendEmailResult mails rows that still have no
 * status with an Excel attachment. verifyRFCs runs both article checks back to back for unattended
 * starts, and helpers arrange grid columns, fill filter combos, export grids and show the last
 * verification date.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using AuditaNET.Classes;
using AuditaNET.Properties;
using DevExpress.Export;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.BusinessLayer;
using DataTable = System.Data.DataTable;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP201111 : XtraForm
    {
        /// <summary>
        /// Sets the investigation status of every row checked in dtRFCsInternos to Estatus after
        /// the user confirms. On the first tab it sends the checked IDs to the business layer for
        /// the current article and reloads through InitData. On the other tab it also rebuilds
        /// RFCInternos from the RFCs typed in textBoxListaEFC and rebinds gridControl2. Any
        /// exception is shown in a message box rather than thrown.
        /// </summary>
        private void ActualizarEstatus(String Estatus)
        {
            try
            {
                String ids = String.Empty;
                String id = String.Empty;
                String FiltroOrigen = String.Empty;
                String EstatusInvestigacion = String.Empty;

                DataRow[] ChekedRows;
                // Formats to "Marcar = True", a boolean filter in DataTable expression syntax, so
                // Select returns only the rows whose check column is set; with none checked, each
                // tab stops with a message before asking anything.
                var Statement = string.Format("Marcar = {0}", true);
                ChekedRows = dtRFCsInternos.Select(Statement);
                //Valida gridviewArticulo69
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    if (ChekedRows.Length == 0)
                    {
                        MessageBox.Show("No se ha seleccionado ningun RFC para el Estatus [" + Estatus + "].");
                        return;
                    }
                    // Picks singular or plural wording from the count, e.g. three checked rows
                    // give "¿Desea Cambiar al Estatus [X] Los [3] RFCs seleccionados?".
                    var Question = "¿Desea Cambiar al Estatus [" + Estatus + "]" + (ChekedRows.Length == 1 ? " El " : " Los ") + (ChekedRows.Length != 1 ? "[" + ChekedRows.Length + "] RFCs seleccionados?" : "RFC seleccionado? ");
                    if (MessageBox.Show(Question, "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        foreach (DataRow dr in ChekedRows)
                        {
                            // Joins the IDs into an unquoted comma list, e.g. IDs 5 and 9 give
                            // "5,9", which is the form CambiarEstatusInvestigacion receives.
                            id = dr["ID"].ToString();
                            if (string.IsNullOrEmpty(ids))
                            {
                                ids = id;
                            }
                            else
                            {
                                ids = ids + ("," + id);
                            }

                            // Unchecks each row so its mark does not carry over into the next
                            // status change.
                            dr["Marcar"] = false;
                        }

                        var Update = new CLS_Articulo69BAL();
                        var Update2 = new CLS_Articulo69B_BAL();
                        // Both business objects are created, but only the one matching
                        // CurrentArticle is called.
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            Update.CambiarEstatusInvestigacion(ids, Estatus);
                        }
                        else
                        {
                            Update2.CambiarEstatusInvestigacion(ids, Estatus);
                        }

                        // ValidarDatatable is cleared before InitData reloads the grouped and
                        // detail views; the external-tab path below reads this flag to decide
                        // whether old tables must be removed before a new one is added.
                        ValidarDatatable = false;
                        InitData(); //Refresca el agrupado y detalle del GridView
                    }
                }
                else //Valida el gridviewExternos
                {
                    if (ChekedRows.Length == 0)
                    {
                        MessageBox.Show("No se ha seleccionado ningun RFC para el Estatus [" + Estatus + "].");
                        return;
                    }
                    var Question = "¿Desea Cambiar al Estatus [" + Estatus + "]" + (ChekedRows.Length == 1 ? " El " : " Los ") + (ChekedRows.Length != 1 ? "[" + ChekedRows.Length + "] RFCs seleccionados?" : "RFC seleccionado? ");
                    if (MessageBox.Show(Question, "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        //Filter rfc
                        string[] stringSeparators = new string[] { "\r\n" };

                        // Splits on CRLF keeping empty entries, so a blank line or trailing
                        // newline adds a '' item; single quotes are doubled so each RFC stays one
                        // literal inside the IN list, e.g. lines ABC and XYZ give "'ABC','XYZ'".
                        var rfcs = textBoxListaEFC.Text.Split(stringSeparators, StringSplitOptions.None);
                        for (int i = 0; i < rfcs.Length; i++)
                        {
                            if (string.IsNullOrEmpty(FiltroOrigen))
                            {
                                FiltroOrigen = "'" + rfcs[i].Replace("'", "''") + "'";
                            }
                            else
                            {
                                FiltroOrigen = FiltroOrigen + (",'" + rfcs[i].Replace("'", "''") + "'");
                            }
                        }

                        // Only the IDs are gathered here; the rows are left checked, but
                        // dtRFCsInternos is replaced by a fresh query a few lines below.
                        foreach (DataRow dr in ChekedRows)
                        {
                            id = dr["ID"].ToString();
                            String rfc = dr["RFC"].ToString();

                            if (string.IsNullOrEmpty(ids))
                            {
                                ids = id;
                            }
                            else
                            {
                                ids = ids + ("," + id);
                            }
                        }

                        var Update = new CLS_Articulo69BAL();
                        var Update2 = new CLS_Articulo69B_BAL();
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            Update.CambiarEstatusInvestigacion(ids, Estatus);
                        }
                        else
                        {
                            Update2.CambiarEstatusInvestigacion(ids, Estatus);
                        }

                        // Replaces dtRFCsInternos with a query limited to the typed RFCs, so the
                        // grid shows their updated status rather than the whole internal list.
                        dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? Update.GetListaRFC(FiltroOrigen) : Update2.GetListaRFC(FiltroOrigen);

                        // When ValidarDatatable is set, RFCInternos and Facturas tables are taken
                        // to be in the set already, and adding another table of the same name
                        // would throw DuplicateNameException. The Facturas relation is dropped
                        // first because a table that takes part in a relation cannot be removed.
                        // Remove by name throws if either table is missing, which ends in the
                        // catch below.
                        if (ValidarDatatable)
                        {
                            if (dsVALIDATIONS.Relations.Contains("Facturas"))
                            {
                                dsVALIDATIONS.Relations.Remove("Facturas");
                            }

                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                            dsVALIDATIONS.Tables.Remove("Facturas");

                            // The new table must carry the name RFCInternos because the grid is
                            // bound by that name a few lines down.
                            dtRFCsInternos.TableName = "RFCInternos";
                            dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                            ValidarDatatable = true;
                        }
                        else
                        {
                            dtRFCsInternos.TableName = "RFCInternos";
                            dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                            ValidarDatatable = true;
                        }

                        // Binds the RFCInternos table of the set by name.
                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        // Makes the grid redraw from the newly bound table.
                        gridControl2.RefreshDataSource();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("ActualizarEstatus: " + ex.Message);
            }
        }

        /// <summary>
        /// Shows and orders the columns of the current article in both RFCSgridView and
        /// gridViewBoletinados, giving each column the position of its name in the array, e.g. RFC
        /// gets VisibleIndex 2 in both lists. Every name must exist as a column in both views, or
        /// the lookup yields null and the assignment throws. Columns not listed keep whatever
        /// visibility they already had.
        /// </summary>
        private void CargarCamposArticulo69AND69B()
        {
            int i = 0;
            String[] CamposArticulo69 = { "Marcar", "ID", "RFC", "RazonSocial", "EstatusInvestigacion", "Tipo", "Message", "Persona", "FechaInicial", "FechaPublicacion", "Origen", "Adjuntos" };
            String[] CamposArticulo69B = { "Marcar", "ID", "RFC", "RazonSocial", "EstatusInvestigacion", "Tipo", "InfoSATpresunto", "InfoDOFpresunto", "InfoDesvirtuaron", "InfoDefinitivo", "FechaSATpresunto", "FechaDOFpresunto", "FechaSATdesvirtuaron", "FechaDOFdesvirtuaron", "FechaSATdefinitivo", "FechaDOFdefinitivo", "Origen", "Adjuntos" };
            if (CurrentArticle == ArticleType.Articulo69)
            {
                foreach (var item in CamposArticulo69)
                {
                    RFCSgridView.Columns[item].VisibleIndex = i;
                    gridViewBoletinados.Columns[item].VisibleIndex = i;

                    gridViewBoletinados.Columns[item].Visible = true;
                    RFCSgridView.Columns[item].Visible = true;

                    i++;
                }
            }
            else
            {
                foreach (var item in CamposArticulo69B)
                {
                    RFCSgridView.Columns[item].VisibleIndex = i;
                    gridViewBoletinados.Columns[item].VisibleIndex = i;

                    gridViewBoletinados.Columns[item].Visible = true;
                    RFCSgridView.Columns[item].Visible = true;

                    i++;
                }
            }
        }

        /// <summary>
        /// Runs the full Articulo69 verification. It fetches the records for the origin chosen in
        /// comboBoxEditOrigen, collects the RFCs flagged IsArticulo69, loads the matching internal
        /// RFC list into the RFCInternos table of dsVALIDATIONS and logs the run.
        /// ThreadAbortException is handled apart from other errors because the method aborts hilo1
        /// when a cancel was requested; all other errors are shown, not thrown.
        /// </summary>
        private void ValidateGeneralArticulo69()
        {
            int RFCs_ENCONTRADOS = 0;
            int TotalRegistros = 0;
            DataTable dtBoletinados = new DataTable();
            CLS_Articulo69BAL BAL_Articulo69;
            String filtro = string.Empty;
            String Message = "OK";
            CLS_gMaestraSAT_BAL gMaestraSatBAL = new CLS_gMaestraSAT_BAL();

            try
            {
                // The old tables are emptied first so bound grids show no stale rows while the new
                // data loads.
                if (dtBOLETINADOS != null)
                {
                    dtBOLETINADOS.Clear();
                }
                if (dtRFCsInternos != null)
                {
                    dtRFCsInternos.Clear();
                }

                BAL_Articulo69 = new CLS_Articulo69BAL();

                // Passes the origin combo's selected index, not its text, to choose which records
                // are fetched.
                dtBOLETINADOS = BAL_Articulo69.GetBoletinados(comboBoxEditOrigen.SelectedIndex);
                // Total_A_Verificar holds the record count and Total_Encontrado rises by one per
                // record in the loop below, so together they form the progress count of the run.
                Total_A_Verificar = dtBOLETINADOS.Rows.Count;
                TotalRegistros = Total_A_Verificar;

                foreach (DataRow item in dtBOLETINADOS.Rows)
                {
                    Total_Encontrado++;

                    // Only records flagged IsArticulo69 are counted as found and added to the
                    // quoted list, e.g. two flagged RFCs give "'ABC','XYZ'"; the list stays empty
                    // when none are flagged.
                    if (Convert.ToBoolean(item["IsArticulo69"]))
                    {
                        RFCs_ENCONTRADOS++;
                        if (string.IsNullOrEmpty(filtro))
                        {
                            filtro = "'" + item["RFC"] + "'";
                        }
                        else
                        {
                            filtro = filtro + (",'" + item["RFC"] + "'");
                        }
                    }
                }

                // The same quoted list serves as the filter of the internal RFC query.
                dtRFCsInternos = BAL_Articulo69.GetListaRFC(filtro);

                // An existing RFCInternos table is removed first because the set rejects a second
                // table of the same name.
                if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                {
                    dsVALIDATIONS.Tables.Remove("RFCInternos");
                }

                dtRFCsInternos.TableName = "RFCInternos";
                dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                if (!ValidarDatatable)
                {
                    ValidarDatatable = true;
                }

                // Sets the found counter equal to the total so the two progress counters end
                // equal, which reads as a finished run.
                Total_Encontrado = Total_A_Verificar;

                //Guarda en Bitacora.
                GuardarBitacoraVerificacion(TotalRegistros, RFCs_ENCONTRADOS, filtro, Message, "Verificacion");

                // Re-enables the consult button and marks the run finished; verifyRFCs reads
                // VerificacionFinalizada to choose its notice.
                bbtnConsultar.Enabled = true;
                VerificacionFinalizada = true;
                // When a cancel was requested, hilo1 is aborted. If hilo1 is the thread running
                // this code, the abort raises ThreadAbortException at once; the inner catch
                // reports it, and the runtime raises it again at the end of that catch.
                if (CancelarVerificacion)
                {
                    try
                    {
                        hilo1.Abort();
                    }
                    catch (ThreadAbortException) //Ejecuta excepción al momento de cancelar el subproceso
                    {
                        MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (ThreadAbortException)
            {
                // Lets the abort travel up instead of being reported as an ordinary error by the
                // general handler below.
                throw;
            }
            catch (Exception ex)
            {
                MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
            }
        }

        /// <summary>
        /// Mails the rows of dtRFCsInternos that still have no investigation status to the
        /// configured administrators, with the rows placed in the body template and in an attached
        /// Excel file. Nothing is sent when the mail login is empty or equals the fixed address
        /// checked below, or when no row qualifies. Errors are rethrown inside a new exception
        /// whose message starts with the method name, so the caller must handle them.
        /// </summary>
        private void SendEmailResult()
        {
            try
            {
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                var SmtpConfig = new CLS_EstuderConfigurationInfo();
                var Smtp = new CLS_ClientConfiguration();
                // CompanyInfo supplies the RFC used in the attachment name further down.
                SmtpConfig = Smtp.GetConfig();

                CLS_Articulo69BAL BAL_Articulo69 = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL BAL_Articulo69B = new CLS_Articulo69B_BAL();

                // The login read here decides whether mail goes out, while the server settings
                // used for sending come from a second GetConfig call on a new client object.
                if (SmtpConfig.SmtpLogin != "notificaciones@correo.example" && !string.IsNullOrEmpty(SmtpConfig.SmtpLogin))
                {
                    var ClientConfig = new CLS_ClientConfiguration();
                    var dtSMTP = ClientConfig.GetConfig();
                    var sBody = string.Empty;
                    // Selects rows whose EstatusInvestigacion is empty or DBNull, i.e. those not
                    // yet given a status.
                    var RFC_Notificar = dtRFCsInternos.Select("EstatusInvestigacion = '' or EstatusInvestigacion is null");
                    DataTable dtSend = new DataTable();

                    // dtSend holds only the columns of the current article. Columns.Add with just
                    // a name creates string columns, so dates and flags travel as text. Each set
                    // follows the grid columns of that article without Adjuntos and with
                    // IsArticulo69 added.
                    if (CurrentArticle == ArticleType.Articulo69)
                    {
                        dtSend.Columns.Add("ID");
                        dtSend.Columns.Add("RFC");
                        dtSend.Columns.Add("RazonSocial");
                        dtSend.Columns.Add("Tipo");
                        dtSend.Columns.Add("IsArticulo69");
                        dtSend.Columns.Add("EstatusInvestigacion");
                        dtSend.Columns.Add("Message");
                        dtSend.Columns.Add("Persona");
                        dtSend.Columns.Add("FechaInicial");
                        dtSend.Columns.Add("FechaPublicacion");
                        dtSend.Columns.Add("Origen");
                        dtSend.Columns.Add("Marcar");
                        if (RFC_Notificar != null && RFC_Notificar.Length > 0)
                        {
                            foreach (DataRow row in RFC_Notificar)
                            {
                                var newRow = dtSend.NewRow();
                                newRow["ID"] = row["ID"];
                                newRow["RFC"] = row["RFC"];
                                newRow["RazonSocial"] = row["RazonSocial"];
                                newRow["Tipo"] = row["Tipo"];
                                newRow["IsArticulo69"] = row["IsArticulo69"];
                                newRow["EstatusInvestigacion"] = row["EstatusInvestigacion"];
                                newRow["Message"] = row["Message"];
                                newRow["Persona"] = row["Persona"];
                                newRow["FechaInicial"] = row["FechaInicial"];
                                newRow["FechaPublicacion"] = row["FechaPublicacion"];
                                newRow["Origen"] = row["Origen"];
                                newRow["Marcar"] = row["Marcar"];
                                dtSend.Rows.Add(newRow);
                            }
                        }
                    }
                    else
                    {
                        dtSend.Columns.Add("ID");
                        dtSend.Columns.Add("RFC");
                        dtSend.Columns.Add("RazonSocial");
                        dtSend.Columns.Add("Tipo");
                        dtSend.Columns.Add("InfoSATpresunto");
                        dtSend.Columns.Add("InfoDOFpresunto");
                        dtSend.Columns.Add("InfoDesvirtuaron");
                        dtSend.Columns.Add("InfoDefinitivo");
                        dtSend.Columns.Add("FechaSATpresunto");
                        dtSend.Columns.Add("FechaDOFpresunto");
                        dtSend.Columns.Add("FechaSATdesvirtuaron");
                        dtSend.Columns.Add("FechaDOFdesvirtuaron");
                        dtSend.Columns.Add("FechaSATdefinitivo");
                        dtSend.Columns.Add("FechaDOFdefinitivo");
                        dtSend.Columns.Add("IsArticulo69");
                        dtSend.Columns.Add("EstatusInvestigacion");
                        dtSend.Columns.Add("Origen");
                        dtSend.Columns.Add("Marcar");

                        if (RFC_Notificar != null && RFC_Notificar.Length > 0)
                        {
                            foreach (DataRow row in RFC_Notificar)
                            {
                                var newRow = dtSend.NewRow();
                                newRow["ID"] = row["ID"];
                                newRow["RFC"] = row["RFC"];
                                newRow["RazonSocial"] = row["RazonSocial"];
                                newRow["Tipo"] = row["Tipo"];
                                newRow["InfoSATpresunto"] = row["InfoSATpresunto"];
                                newRow["InfoDOFpresunto"] = row["InfoDOFpresunto"];
                                newRow["InfoDesvirtuaron"] = row["InfoDesvirtuaron"];
                                newRow["InfoDefinitivo"] = row["InfoDefinitivo"];
                                newRow["FechaSATpresunto"] = row["FechaSATpresunto"];
                                newRow["FechaDOFpresunto"] = row["FechaDOFpresunto"];
                                newRow["FechaSATdesvirtuaron"] = row["FechaSATdesvirtuaron"];
                                newRow["FechaDOFdesvirtuaron"] = row["FechaDOFdesvirtuaron"];
                                newRow["FechaSATdefinitivo"] = row["FechaSATdefinitivo"];
                                newRow["FechaDOFdefinitivo"] = row["FechaDOFdefinitivo"];
                                newRow["IsArticulo69"] = row["IsArticulo69"];
                                newRow["EstatusInvestigacion"] = row["EstatusInvestigacion"];
                                newRow["Origen"] = row["Origen"];
                                newRow["Marcar"] = row["Marcar"];
                                dtSend.Rows.Add(newRow);
                            }
                        }
                    }

                    // dtSend is never null at this point; the row count is what decides whether
                    // anything is sent.
                    if (dtSend != null && dtSend.Rows.Count > 0)
                    {
                        // Both the body and the subject are chosen by CurrentArticle, so the
                        // article must be set before this method runs.
                        sBody = CurrentArticle == ArticleType.Articulo69 ? BAL_Articulo69.GetPlantillaArticulo69(dtSend) : BAL_Articulo69B.GetPlantillaArticulo69B(dtSend);
                        String Affair = CurrentArticle == ArticleType.Articulo69 ? "Reporte de Estados de RFCs bajo el Articulo 69" : "Reporte de Estados de RFCs bajo el Articulo 69B";

                        // Builds the attachment path under a Temp folder of the current directory
                        // as the company RFC, an underscore, then the date and time parts with no
                        // padding or separators, so hour 9 adds "9" rather than "09".
                        string sFile = string.Format("{0}{1}{2}_{3}{4}{5}{6}{7}{8}.xls", System.Environment.CurrentDirectory, "\\Temp\\", CompanyInfo.Rfc, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
                        CLS_Excel.Save2ExcelFile(dtSend, sFile);

                        List<string> Adjuntos = new List<string>();
                        Adjuntos.Add(sFile);

                        List<string> Destinatarios = new List<string>();
                        // AdministratorEmail may hold several addresses separated by ';', each
                        // becoming one recipient; when it is empty, the mail goes to the login
                        // address itself.
                        if (!string.IsNullOrEmpty(SmtpConfig.AdministratorEmail.ToString()))
                        {
                            var emails = SmtpConfig.AdministratorEmail.ToString().Split(';');
                            foreach (var email in emails)
                            {
                                Destinatarios.Add(email);
                            }
                        }
                        else
                        {
                            Destinatarios.Add(SmtpConfig.SmtpLogin.ToString());
                        }

                        //Envía email a configurado
                        CLS_Email.SendEmailMessage(dtSMTP.SmtpServer, dtSMTP.SmtpPort, dtSMTP.SmtpLogin, dtSMTP.SmtpPass, dtSMTP.SmtpLogin, Affair, Destinatarios, Affair, sBody, false, true, Adjuntos, dtSMTP.SmtpSSL);

                        // Removes the temporary file after sending and ignores a failed delete, so
                        // cleanup cannot turn a sent mail into an error.
                        try
                        {
                            //Elimina archivo de plantilla excel
                            if (File.Exists(sFile))
                            {
                                File.Delete(sFile);
                            }
                        }
                        catch {}
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SendEmailResult: " + ex.Message);
            }
        }

        /// <summary>
        /// Verifies only the RFCs typed one per line in textBoxListaEFC. Each returned record
        /// flagged IsArticulo69 is inserted or updated in the stored Articulo69 entries, and each
        /// unflagged one has its stored entry deleted by RFC. Results go to the RFCExternos table
        /// of dsVALIDATIONS and the run is logged. Errors other than a thread abort are shown and
        /// still leave the progress fields marked complete.
        /// </summary>
        private void ValidateIndividualArticulo69()
        {
            String filtro = string.Empty;
            int RFCs_ENCONTRADOS = 0;
            int TotalRegistros = 0;
            DataTable dtBoletinados = new DataTable();
            DataTable dtDS;
            CLS_Articulo69BAL BAL_Articulo69;

            String Origen = string.Empty;
            String Message = "OK";
            try
            {
                BAL_Articulo69 = new CLS_Articulo69BAL();

                string[] stringSeparators = new string[] {"\r\n"};
                // Empty lines are dropped here, and quotes are doubled so each RFC stays one
                // literal, e.g. "ABC\r\n\r\nXYZ" gives "'ABC','XYZ'".
                string[] rfcs = this.textBoxListaEFC.Text.Split(stringSeparators, StringSplitOptions.RemoveEmptyEntries);

                foreach (string s in rfcs)
                {
                    if (string.IsNullOrEmpty(filtro))
                    {
                        filtro += string.Format("'{0}'", s.Replace("'", "''"));
                    }
                    else
                    {
                        filtro += string.Format(",'{0}'", s.Replace("'", "''"));
                    }
                }

                // Empties the table bound to gridControl2 so it shows nothing during the run; the
                // cast needs that source to be a DataTable or null, or an InvalidCastException
                // goes to the catch below.
                dtDS = (DataTable) this.gridControl2.DataSource;
                // Clone copies only the schema of dtBOLETINADOS, which must therefore be set; when
                // the list is not empty, the clone is replaced by the query result below.
                this.dtBOLETINADOSIndividual = this.dtBOLETINADOS.Clone();


                if (dtDS != null)
                {
                    dtDS.Clear();
                }

                if (this.dtBOLETINADOSIndividual != null)
                {
                    this.dtBOLETINADOSIndividual.Clear();
                }

                if (!string.IsNullOrEmpty(filtro))
                {
                    // Counts the entries by splitting the quoted list on commas, e.g.
                    // "'ABC','XYZ'" gives 2.
                    Total_A_Verificar = filtro.Split(',').Length;
                    TotalRegistros = Total_A_Verificar;
                    int RFCs_Actualizados = 0;
                    
                    dtBOLETINADOSIndividual = BAL_Articulo69.GetBoletinadosRFC(filtro);

                    // Total_Encontrado advances once per returned record, giving progress against
                    // Total_A_Verificar.
                    foreach (DataRow item in dtBOLETINADOSIndividual.Rows)
                    {
                        // Valida el RFC en Articulo69 si ya existe deberá actualizarlo.
                        Total_Encontrado++;
                        if (Convert.ToBoolean(item["IsArticulo69"]))
                        {
                            RFCs_ENCONTRADOS++;
                            // A zero ID triggers a lookup by RFC and Tipo. The found ID is written
                            // into the row so Update receives it, and a zero result leads to an
                            // insert instead.
                            if (Convert.ToInt32(item["ID"]) == 0)
                            {
                                item["ID"] = BAL_Articulo69.ValidarRFC(item["RFC"].ToString(), item["Tipo"].ToString());
                                if (Convert.ToInt32(item["ID"]) == 0)
                                {
                                    BAL_Articulo69.Insertar(item);
                                }
                                else
                                {
                                    BAL_Articulo69.Update(item);
                                }
                            }
                            else
                            {
                                //Actualiza el RFC con sus restrictiones en caso de encontrar en Articulo69.
                                BAL_Articulo69.Update(item);
                            }
                            // Only flagged RFCs go into the list that is passed to the history
                            // log.
                            if (string.IsNullOrEmpty(Origen))
                            {
                                Origen = "'" + item["RFC"] + "'";
                            }
                            else
                            {
                                Origen = Origen + (",'" + item["RFC"] + "'");
                            }
                        }
                        else
                        {
                            // An RFC that comes back unflagged has its stored entry removed.
                            BAL_Articulo69.DeleteByRFC(item["RFC"].ToString());
                        }
                    }

                    // A requested cancel is recorded in the history message as Cancelado instead
                    // of OK.
                    if (CancelarVerificacion)
                    {
                        Message = "Cancelado";
                    }

                    // RFCExternos is replaced the same way RFCInternos is in the general run,
                    // since the set rejects duplicate table names.
                    if (dsVALIDATIONS.Tables.Contains("RFCExternos"))
                    {
                        dsVALIDATIONS.Tables.Remove("RFCExternos");
                    }

                    dtBOLETINADOSIndividual.TableName = "RFCExternos";
                    dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);

                    if (ValidarDatatable)
                    {
                        ValidarDatatable = true;
                    }

                    //Guarda en Bitacora.

                    GuardarBitacoraVerificacion(TotalRegistros, RFCs_ENCONTRADOS, Origen, Message, "Verificacion");

                    // Equal counters and VerificacionFinalizada mark the run complete; the cancel
                    // handling that follows matches ValidateGeneralArticulo69.
                    Total_Encontrado = Total_A_Verificar;
                    bbtnConsultar.Enabled = true;
                    VerificacionFinalizada = true;
                    if (CancelarVerificacion)
                    {
                        try
                        {
                            hilo1.Abort();
                        }
                        catch (ThreadAbortException) //Ejecuta excepción al momento de cancelar el subproceso
                        {
                            MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                    }
                }
                else
                {
                    // With no RFCs typed, the run ends at once, and no history record is written.
                    VerificacionFinalizada = true;
                }
            }
            catch (ThreadAbortException)
            {
                throw;
            }
            catch (Exception ex)
            {
                MessageBox.Show("ValidateIndividualArticulo69: " + ex.Message);
                // After showing the error, the counters are still made equal and the run is marked
                // finished.
                Total_Encontrado = Total_A_Verificar;
                VerificacionFinalizada = true;
            }
        }

        private void CargarComboFiltros()
        {
            if (CurrentArticle == ArticleType.Articulo69)
            {
                TipoFiltrocomboBoxEdit.Properties.Items.Add("Todos");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaInicial");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaPublicacion");

                comboBoxEditTipoIndividual.Properties.Items.Add("Todos");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaInicial");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaPublicacion");
            }
            else
            {
                TipoFiltrocomboBoxEdit.Properties.Items.Add("Todos");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaSATPresunto");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaDOFpresunto");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaSATdesvirtuaron");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaDOFdesvirtuaron");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaSATdefinitivo");
                TipoFiltrocomboBoxEdit.Properties.Items.Add("FechaDOFdefinitivo");

                comboBoxEditTipoIndividual.Properties.Items.Add("Todos");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaSATPresunto");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaDOFpresunto");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaSATdesvirtuaron");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaDOFdesvirtuaron");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaSATdefinitivo");
                comboBoxEditTipoIndividual.Properties.Items.Add("FechaDOFdefinitivo");
            }
        }

        /// <summary>
        /// Exports a master grid together with its detail view to an XLS file. Both views are set
        /// to print with every group and detail expanded, without footer or print styles and with
        /// flat borders, so the WYSIWYG export contains all rows as laid out. AutoSize sets whether
        /// columns are fitted to the page width. OpenFile opens the result and then shows a
        /// completion message.
        /// </summary>
        private void ExportToExcel(String FileName, GridView DataView, GridView DataViewDetail, GridControl GridC, bool AutoSize, bool OpenFile = true)
        {
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;

            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            DataViewDetail.OptionsPrint.PrintFooter = false;
            DataViewDetail.OptionsPrint.UsePrintStyles = false;
            DataViewDetail.OptionsPrint.AutoWidth = AutoSize;
            DataViewDetail.OptionsPrint.ExpandAllDetails = true;
            DataViewDetail.OptionsPrint.ExpandAllGroups = true;

            DataViewDetail.OptionsBehavior.AutoPopulateColumns = true;
            DataViewDetail.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            GridC.ExportToXls(FileName, new XlsExportOptionsEx
            {
                ExportType = DevExpress.Export.ExportType.WYSIWYG
            });

            //Abre el archivo exportado
            if (OpenFile)
            {
                // Process.Start with a file path launches the program associated with that file
                // type, so a handler for .xls has to be present.
                Process.Start(FileName);
                MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Exports a single grid to XLSX in text export mode as one file, using the same print
        /// settings as the overload above. Nothing is written unless the extension is exactly
        /// ".xlsx"; the comparison is case-sensitive, so "Report.XLSX" is skipped. The file is not
        /// opened afterwards.
        /// </summary>
        private void ExportToExcel(String FileName, GridView DataView, GridControl GridC, bool AutoSize)
        {
            string extension = new FileInfo(FileName).Extension;
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;

            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            var Options = new XlsxExportOptions(TextExportMode.Text);
            Options.ExportMode = XlsxExportMode.SingleFile;

            if (extension == ".xlsx")
            {
                GridC.ExportToXlsx(FileName, Options);
            }
        }

        /// <summary>
        /// Saves one history record for a verification run: time, total checked, number found,
        /// message, action and article, plus how many listed RFCs in dtRFCsInternos come from
        /// Proveedores and from Clientes. Errors are shown rather than thrown, so a failed save
        /// does not stop the run that called it.
        /// </summary>
        private void GuardarBitacoraVerificacion(int TotalVericacion, int CantidadEncontrados, String RFCs, String mensaje, String Acccion)
        {
            try
            {

                CLS_HistorialVerificacionArticulo69Info oHistorialVerificacionInfo = new CLS_HistorialVerificacionArticulo69Info();
                // Formatting and parsing back drops fractions of a second, so the stored time is
                // in whole seconds.
                var fecha = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                oHistorialVerificacionInfo.FechaVerificacion = Convert.ToDateTime(fecha);
                oHistorialVerificacionInfo.CantidadEncontrados = CantidadEncontrados;
                oHistorialVerificacionInfo.TotalVericacion = TotalVericacion;
                oHistorialVerificacionInfo.Message = mensaje;
                oHistorialVerificacionInfo.Accion = Acccion;

                // An empty list becomes "''" so the expression "RFC in ('')" below stays valid; an
                // empty "in ()" would not parse.
                if (string.IsNullOrEmpty(RFCs))
                {
                    RFCs = "''";
                }
                if (CurrentArticle == ArticleType.Articulo69)
                {
                    oHistorialVerificacionInfo.Articulo = "69";
                }
                else
                {
                    oHistorialVerificacionInfo.Articulo = "69B";
                }

                #region

                // Counts rows of dtRFCsInternos whose Origen is Proveedores and whose RFC is in
                // the list, e.g. "'ABC','XYZ'" with only ABC from Proveedores gives 1; the null
                // and DBNull checks fall back to 0.
                object CantProveedores = dtRFCsInternos.Compute("count(RFC)", string.Format("Origen = 'Proveedores' and RFC in ({0})", RFCs));
                if (CantProveedores != null && CantProveedores != DBNull.Value)
                {
                    oHistorialVerificacionInfo.CantidadRFCProveedores = Convert.ToInt32(CantProveedores);
                }
                else
                {
                    oHistorialVerificacionInfo.CantidadRFCProveedores = 0;
                }

                object CantClientes = dtRFCsInternos.Compute("count(RFC)", string.Format("Origen = 'Clientes' and RFC in ({0})", RFCs));
                if (CantClientes != null && CantClientes != DBNull.Value)
                {
                    oHistorialVerificacionInfo.CantidadRFCClientes = Convert.ToInt32(CantClientes);
                }
                else
                {
                    oHistorialVerificacionInfo.CantidadRFCClientes = 0;
                }
                #endregion
                CLS_HistorialVerificacionArticulo69BAL HistorialBAL = new CLS_HistorialVerificacionArticulo69BAL();
                HistorialBAL.Save(oHistorialVerificacionInfo);
            }
            catch (Exception ex)
            {
                MessageBox.Show("GuardarBitacoraVerificacion: " + ex.Message);
            }
        }

        /// <summary>
        /// Shows the time of the latest history record for the current article in
        /// labelControlDateVerification; the label keeps its text when there is no record.
        /// </summary>
        private void getDateVerification()
        {
            CLS_HistorialVerificacionArticulo69Info oHistorial = new CLS_HistorialVerificacionArticulo69Info();
            CLS_HistorialVerificacionArticulo69BAL oHistorialBAL = new CLS_HistorialVerificacionArticulo69BAL();
            string TYpeArticle = string.Empty;

            if (CurrentArticle == ArticleType.Articulo69)
            {
                TYpeArticle = "69";
            }
            else
            {
                TYpeArticle = "69B";
            }

            oHistorial = oHistorialBAL.GetLasHistorial(TYpeArticle);

            if (oHistorial != null)
            {
                labelControlDateVerification.Text = oHistorial.FechaVerificacion.ToString();
            }
        }

        /// <summary>
        /// Bitmap.GetHicon creates an icon handle that Icon.FromHandle does not take ownership of,
        /// so verifyRFCs frees it through this call after disposing the Icon.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true)]
        private static extern bool DestroyIcon(IntPtr hIcon);

        /// <summary>
        /// For unattended starts, when AutoVerify is Yes, runs the general check for Articulo69 and
        /// then for Articulo69B, shows a tray notice before and after each, and closes the form.
        /// CurrentArticle is set before each call because GuardarBitacoraVerificacion and the
        /// notices read it. Any exception ends in an error notice and Close as well; with
        /// AutoVerify not Yes, the method does nothing.
        /// </summary>
        public void verifyRFCs()
        {
            if (AutoVerify == AutoStart.Yes)
            {
                Bitmap bit = new Bitmap(Resources.Search);
                IntPtr hIcono = bit.GetHicon();
                Icon icono = Icon.FromHandle(hIcono);
                try
                {
                    getNotifyIcon(icono, CurrentArticle.ToString(), CurrentArticle.ToString(), "Iniciando proceso: Verificar RFC.", ToolTipIcon.Info, 3000);
                    for (int i = 0; i < 2; i++)
                    {
                        if (i == 0)
                        {
                            CurrentArticle = ArticleType.Articulo69;
                            ValidateGeneralArticulo69();
                        }
                        if (i == 1)
                        {
                            CurrentArticle = ArticleType.Articulo69B;
                            ValidateGeneralArticulo69B();
                        }

                        // The notice after each article depends on VerificacionFinalizada as the
                        // validation left it.
                        if (VerificacionFinalizada)
                        {
                            getNotifyIcon(icono, CurrentArticle.ToString(), CurrentArticle.ToString(), "Proceso completo: Verificar RFCs.", ToolTipIcon.Info, 3000);
                        }
                        else
                        {
                            getNotifyIcon(icono, CurrentArticle.ToString(), CurrentArticle.ToString(), "La verificación de RFCs no terminó correctamente.", ToolTipIcon.Warning, 3000);
                        }
                    }
                    Close();
                   
                }
                catch (Exception ex)
                {
                    getNotifyIcon(icono, CurrentArticle.ToString(), CurrentArticle.ToString(), string.Format("verifyRFCs: {0}", ex.Message),
                                ToolTipIcon.Error, 3000);
                    Close();
                }
                finally
                {
                    // Runs on success and failure alike: the Icon is disposed before its handle is
                    // destroyed, and the bitmap is released last.
                    icono.Dispose();
                    // The handle is a Windows icon only on Windows; Mono has no user32 DestroyIcon.
                    if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                        DestroyIcon(hIcono);
                    bit.Dispose();
                }
            }
        
        }
        

    }
}
