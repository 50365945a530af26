/*
 * Checks taxpayer IDs against a remote list service and publishes the flagged ones into the shared
 * DataSet dsVALIDATIONS for the form's grids. The individual path reads IDs typed one per line,
 * queries the service once per ID, builds rows in a fresh clone of dtBOLETINADOS and deletes store
 * entries for IDs that are not flagged. The list path loads stored suppliers and clients and sends
 * them in comma-joined batches of 1000 to VerificaRFC69B. VerificaRFC69B retries the service call,
 * deletes IDs the service did not return, writes the flagged rows to dtBOLETINADOS, and inserts or
 * updates them in the store. Both paths then fetch related invoices, replace the named tables in
 * dsVALIDATIONS, optionally link them by RFC, write a run entry and stamp the verification date.
 * The form fields Total_A_Verificar, Total_Encontrado, CancelarVerificacion,
 * VerificacionFinalizada and ValidarDatatable carry progress and state between these methods.
 */
#region Using Directives
using Microsoft.VisualBasic;
using Microsoft.Win32;
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Net.Mail;
using System.Text;
using System.Threading;
using System.Windows.Forms;
#endregion

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200111 : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Checks each ID typed in textBoxListaEFC one at a time. Flagged IDs get a full row with
        /// dates, investigation status and extra status columns. Any other ID gets a short row and
        /// is deleted from the store. The rows are published in dsVALIDATIONS as "RFCExternos". Any
        /// exception is written to a text log file, and it is shown to the user only when
        /// AutoVerify is No.
        /// </summary>
        private void ValidateIndividualArticulo69B()
        {
            // contador counts the flagged IDs and is passed to the run log as the found count.
            int contador = 0;
            DataTable dtVALIDAR = new DataTable();
            CLS_Articulo69B_BAL cLSCCompleta;
            DataRow drnuevo;
            DataTable dtDatos;
            int id_boletinIndi;
            string[] aRFCs;
            string myRFC;
            string LRFC = string.Empty;
            // Status stays "OK" unless the loop stops on cancel.
            string Status = "OK";
            gridControl2.DataSource = null;
            DalvatixService myDalvatixService;
            Articulo69Bresponse myArticulo69;
            try
            {
                cLSCCompleta = new CLS_Articulo69B_BAL();
                // StringSplitOptions.RemoveEmptyEntries drops empty entries, so a trailing line
                // break adds no empty ID.
                aRFCs = textBoxListaEFC.Text.Split(new[] { "\r\n" }, StringSplitOptions.RemoveEmptyEntries);
                myDalvatixService = new DalvatixService();
                dtDatos = gridControl2.DataSource as DataTable;
                if (dtDatos != null)
                    dtDatos.Clear();
                // Clone copies the columns of dtBOLETINADOS without its rows, so each individual
                // run starts from an empty table with the same schema.
                dtBOLETINADOSIndividual = dtBOLETINADOS.Clone();
                if (dtBOLETINADOSIndividual != null)
                    dtBOLETINADOSIndividual.Clear();

                // When the text box yields no IDs, the method ends without touching dsVALIDATIONS,
                // the run log, bbtnConsultar or VerificacionFinalizada.
                if (aRFCs != null && aRFCs.Length != 0)
                {
                    // These fields hold the progress of the run. With 3 IDs, Total_A_Verificar is
                    // 3 while the second ID is checked, and Total_Encontrado is 2.
                    Total_A_Verificar = aRFCs.Length;
                    int cuentaRFC = 0;
                    foreach (string ListRfcTMP in aRFCs)
                    {
                        cuentaRFC++;
                        Total_Encontrado = cuentaRFC;
                        myRFC = ListRfcTMP;
                        RFC_Activo = ListRfcTMP;

                        // The service is called once per ID. A null response counts as not flagged
                        // and goes to the else branch.
                        myArticulo69 = myDalvatixService.ValidateArticulo69BEx(myRFC);
                        if (myArticulo69 != null && myArticulo69.IsArticulo69)
                        {
                            contador++;

                            // ValidarRFC returns the stored ID for this RFC and Tipo, and that
                            // value fills the ID column.
                            id_boletinIndi = cLSCCompleta.ValidarRFC(myArticulo69.RFC, myArticulo69.Tipo);
                            // The status lookup is filtered by the selected index of
                            // comboBoxEditorigenindividual.
                            DataTable estatusInvestigacion = cLSCCompleta.ValidarEstatusRFC(myArticulo69.RFC, comboBoxEditorigenindividual.SelectedIndex);
                            // Its result is passed, together with the first status row, to
                            // RowSetValuesFromRow below.
                            var extraColumns = CreateNewColumnsInTable(estatusInvestigacion, dtBOLETINADOSIndividual, true);

                            drnuevo = dtBOLETINADOSIndividual.NewRow();
                            drnuevo["Marcar"] = false;
                            drnuevo["ID"] = id_boletinIndi;
                            drnuevo["RFC"] = myArticulo69.RFC;
                            drnuevo["RazonSocial"] = myArticulo69.RazonSocial;
                            drnuevo["Tipo"] = myArticulo69.Tipo;
                            drnuevo["InfoSATpresunto"] = myArticulo69.InfoSATpresunto;
                            drnuevo["InfoDOFpresunto"] = myArticulo69.InfoDOFpresunto;
                            drnuevo["InfoDesvirtuaron"] = myArticulo69.InfoDesvirtuaron;
                            drnuevo["InfoDefinitivo"] = myArticulo69.InfoDefinitivo;
                            // A date whose year is 2000 or earlier leaves the cell as DBNull,
                            // which also covers a DateTime.MinValue default. Any other date passes
                            // through ValidarFecha and Convert.ToDateTime and is stored as text.
                            // With "H" the hour is not padded, so a time of 9:07:00 prints as
                            // 9:07:00, not 09:07:00.
                            if (myArticulo69.FechaSATpresunto.Year > 2000)
                                drnuevo["FechaSATpresunto"] = Convert.ToDateTime(ValidarFecha(myArticulo69.FechaSATpresunto.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            if (myArticulo69.FechaDOFpresunto.Year > 2000)
                                drnuevo["FechaDOFpresunto"] = Convert.ToDateTime(ValidarFecha(myArticulo69.FechaDOFpresunto.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            if (myArticulo69.FechaSATdesvirtuaron.Year > 2000)
                                drnuevo["FechaSATdesvirtuaron"] = Convert.ToDateTime(ValidarFecha(myArticulo69.FechaSATdesvirtuaron.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            if (myArticulo69.FechaDOFdesvirtuaron.Year > 2000)
                                drnuevo["FechaDOFdesvirtuaron"] = Convert.ToDateTime(ValidarFecha(myArticulo69.FechaDOFdesvirtuaron.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            if (myArticulo69.FechaSATdefinitivo.Year > 2000)
                                drnuevo["FechaSATdefinitivo"] = Convert.ToDateTime(ValidarFecha(myArticulo69.FechaSATdefinitivo.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            if (myArticulo69.FechaDOFdefinitivo.Year > 2000)
                                drnuevo["FechaDOFdefinitivo"] = Convert.ToDateTime(ValidarFecha(myArticulo69.FechaDOFdefinitivo.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            // These two values arrive as strings, so a null or empty value is
                            // skipped before any parsing.
                            if (!string.IsNullOrEmpty(myArticulo69.Fha_Cambio_SAT))
                            {
                                // ValidarFecha2 parses the text for the year check, as the list
                                // path does.
                                if (ValidarFecha2(myArticulo69.Fha_Cambio_SAT).Year > 2000)
                                    drnuevo["FechaListaSAT"] = Convert.ToDateTime(ValidarFecha(myArticulo69.Fha_Cambio_SAT.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            }

                            if (!string.IsNullOrEmpty(myArticulo69.Fha_Cambio_Doc))
                            {
                                if (ValidarFecha2(myArticulo69.Fha_Cambio_Doc).Year > 2000)
                                    drnuevo["FechaActualizacionLista"] = Convert.ToDateTime(ValidarFecha(myArticulo69.Fha_Cambio_Doc.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                            }
                            drnuevo["IsArticulo69"] = myArticulo69.IsArticulo69;
                            // Only the first status row is read, and a null or empty status table
                            // gives "".
                            drnuevo["EstatusInvestigacion"] = estatusInvestigacion != null && estatusInvestigacion.Rows.Count > 0 ? estatusInvestigacion.Rows[0]["EstatusInvestigacion"].ToString() : "";

                            // Here Origen comes from ValidarOrigenRFC for the typed ID. The list
                            // path instead looks it up in its source table.
                            drnuevo["Origen"] = cLSCCompleta.ValidarOrigenRFC(myRFC);

                            // LRFC builds a quoted list of the flagged IDs for the run log:
                            // flagging A and then B gives "'A','B'".
                            if (string.IsNullOrEmpty(LRFC))
                                LRFC = "'" + myRFC + "'";
                            else
                                LRFC = LRFC + ",'" + myRFC + "'";

                            // Extra status columns are filled only when a status row exists;
                            // otherwise they stay DBNull.
                            if (estatusInvestigacion != null && estatusInvestigacion.Rows.Count > 0)
                            {
                                RowSetValuesFromRow(estatusInvestigacion.Rows[0], drnuevo, extraColumns);
                            }

                            dtBOLETINADOSIndividual.Rows.Add(drnuevo);
                        }
                        else
                        {
                            // For an ID that is not flagged, the row carries only Marcar, RFC and
                            // mensajeResultOK in Tipo, so its ID and date cells stay null.
                            drnuevo = dtBOLETINADOSIndividual.NewRow();
                            drnuevo["Marcar"] = false;
                            drnuevo["RFC"] = myRFC;
                            drnuevo["Tipo"] = mensajeResultOK;
                            dtBOLETINADOSIndividual.Rows.Add(drnuevo);
                            // The stored entry of an ID that is not flagged is deleted.
                            cLSCCompleta.DeleteByRFC(myRFC);
                            // LRFC_TMP is a form field that is appended without quotes and is not
                            // reset in this method.
                            if (string.IsNullOrEmpty(LRFC_TMP))
                                LRFC_TMP = myRFC;
                            else
                                LRFC_TMP = LRFC_TMP + "," + myRFC;
                        }
                        // Cancel is checked only after an ID is fully handled, so that ID's row is
                        // kept and the remaining IDs are skipped. "Cancelado" then reaches the run
                        // log.
                        if (CancelarVerificacion)
                        {
                            Status = "Cancelado";
                            break;
                        }
                    }



                    if (dtBOLETINADOSIndividual != null && dtBOLETINADOSIndividual.Rows.Count > 0)
                    {
                        // The first argument maps a CurrentArticle of 0 to 0 and any other value
                        // to 1.
                        dtFACTURAS = cLSCCompleta.GetRelatedInvoicesCallBack((int)CurrentArticle == 0 ? 0 : 1, comboBoxEditorigenindividual.SelectedIndex, false);
                    }
                    // ValidarDatatable records that the tables were added on an earlier run. The
                    // relation is removed before its tables because a DataSet refuses to remove a
                    // table that still takes part in a relation.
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

                        // The table is renamed before it is added, so the next run finds it under
                        // the same name and removes it.
                        dtBOLETINADOSIndividual.TableName = "RFCExternos";
                        dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);

                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                    }
                    else
                    {
                        // On the first run the tables are added without any removal, and
                        // ValidarDatatable is then set so later runs take the removal branch.
                        dtBOLETINADOSIndividual.TableName = "RFCExternos";
                        dsVALIDATIONS.Tables.Add(dtBOLETINADOSIndividual);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                        ValidarDatatable = true;
                    }
                    if (VerRelacion == VerRelacionType.Yes)
                    {
                        // The relation links each ID row to its invoices through the RFC columns.
                        // Passing false creates no constraints, so invoices without a matching
                        // parent row are accepted.
                        DataRelation dr = new DataRelation("Facturas", dtBOLETINADOSIndividual.Columns["RFC"], dtFACTURAS.Columns["RFC"], false);
                        dsVALIDATIONS.Relations.Add(dr);
                    }



                    // cuentaRFC is the number of IDs processed, which is lower than the number
                    // typed after a cancel. contador is the number that were flagged.
                    GuardarBitacoraVerificacion(cuentaRFC, contador, LRFC, Status, "Verificacion");
                    // Invoke runs the update on the thread that owns the label. The "hh ... tt"
                    // format gives a 12-hour clock with the culture's AM/PM designator.
                    labelControlDateVerification.Invoke((System.Action)(() =>
                    {
                        labelControlDateVerification.Text = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt");
                    }));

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
                            MessageBox.Show("La verificación ha sido cancelado", "Cancelar", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }

                }

            }
            catch (Exception ex)
            {
                // The catch block builds one log line with the company RFC, the time, the user,
                // the exception message, the failing method name and the typed IDs.
                CLS_CompaniaBAL _EmpresaBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo _EmpresaInfo = new CLS_CompaniaInfo();
                _EmpresaInfo = _EmpresaBal.GetCompaniaInfo();
                // Here the split keeps empty entries. Each ID is joined with a leading comma and
                // the first character is then dropped: "A\r\nB" gives ",A,B" and then "A,B".
                string[] parametrosAux = textBoxListaEFC.Text.Split(new[] { "\r\n" }, StringSplitOptions.None);
                string parametros = "";
                foreach (string rfc in parametrosAux)
                {
                    parametros = parametros + "," + rfc;
                }
                parametros = parametros.Substring(1, parametros.Length - 1);


                StringBuilder log = new StringBuilder();
                log.AppendLine(string.Format("RFCEmpresa: {0}  FechayHora: {1}  Usuario: {2}  Excepcion: {3}   Metodo: WS,{4}   Parametros: RFCs|{5}",
                _EmpresaInfo.Rfc.ToString(), DateTime.Now, SystemInformation.UserName, ex.Message.ToString(),
                ex.TargetSite.Name.ToString(), parametros));
                // A failure while writing the log file is swallowed, so the message box can still
                // follow.
                try
                {
                    // In the file name the month and day are not padded, so month 3 and day 5
                    // appear as "35". The hour, minute and second use two digits each.
                    CLS_FileAccess.WriteTextFile(string.Format("Logws_{0}_{1}{2}{3}_{4}{5}{6}.txt", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, DateTime.Now.Date.Year, DateTime.Now.Date.Month, DateTime.Now.Date.Day, DateTime.Now.Hour.ToString("D2"), DateTime.Now.Minute.ToString("D2"), DateTime.Now.Second.ToString("D2")), log.ToString());
                }
                catch
                {
                }

                // The message box appears only in manual mode; automatic runs leave only the log
                // file.
                if (AutoVerify == AutoStart.No)
                    System.Windows.Forms.MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
            }
        }
        /// <summary>
        /// Checks every stored supplier and client, or only the chosen origin, in batches through
        /// VerificaRFC69B, which rebuilds dtBOLETINADOS and the store. It then reloads
        /// dtRFCsInternos from the store and publishes it in dsVALIDATIONS with the invoices.
        /// Errors set both the cancel and finished flags.
        /// </summary>
        private void ValidateGeneralArticulo69BByList()
        {
            int contador = 0;
            int contadorRFC = 0;
            // MensajeVerificacion starts as "OK". VerificaRFC69B may set it to "Cancelado", and
            // after the run log is written it is replaced by a summary text.
            MensajeVerificacion = "OK";
            string RFC_TMP = "";
            DataTable dt = null;
            DataTable dtVALIDAR = new DataTable();
            // Lista_RFCs is cleared here and filled by VerificaRFC69B with the flagged IDs of
            // every batch.
            Lista_RFCs = string.Empty;

            try
            {
                CLS_Articulo69B_BAL myrfcBAL = new CLS_Articulo69B_BAL();
                if (comboBoxEditOrigen.EditValue.ToString() != "Todos")
                {
                    dt = myrfcBAL.GetSuppliersOrClient(comboBoxEditOrigen.EditValue.ToString());
                }
                else
                {
                    dt = myrfcBAL.GetSuppliersAndClient();
                }



                if (dtBOLETINADOS != null)
                    dtBOLETINADOS.Clear();
                if (dtRFCsInternos != null)
                    dtRFCsInternos.Clear();
                if (dt != null && dt.Rows.Count > 0)
                {
                    // DeleteRFC is called once before the batches start, and only when the source
                    // has rows.
                    myrfcBAL.DeleteRFC();
                    Total_A_Verificar = dt.Rows.Count;
                    // Batches hold 1000 IDs. With 2500 rows, batches are sent at rows 1000 and
                    // 2000, and the remaining 500 are sent after the loop, making three calls.
                    int LimitRFCsQ = 1000;
                    int CantidadRegistroQuery = 0;
                    contadorRFC = 0;
                    RFC_TMP = "";

                    Total_A_Verificar = dt.Rows.Count;
                    foreach (DataRow dr in dt.Rows)
                    {
                        contadorRFC++;
                        CantidadRegistroQuery++;
                        Total_Encontrado = contadorRFC;
                        // The list is joined with bare commas, for example "A,B,C", which matches
                        // the Split(',') in VerificaRFC69B.
                        if (RFC_TMP.Trim() == "")
                            RFC_TMP = dr["RFC"].ToString();
                        else
                            RFC_TMP = $"{RFC_TMP},{dr["RFC"].ToString()}";

                        if (CantidadRegistroQuery == LimitRFCsQ)
                        {
                            // contador grows by the number of flagged entries the service returned
                            // for the batch, not by the number of rows found.
                            contador = contador + VerificaRFC69B(RFC_TMP, dt);
                            CantidadRegistroQuery = 0;
                            RFC_TMP = "";
                        }
                    }
                    // The counter is reset to 0 at each full batch, so it is always below the
                    // limit here; the remainder call runs only when rows are left over.
                    if (CantidadRegistroQuery > 0 && CantidadRegistroQuery < LimitRFCsQ)
                    {
                        contador = contador + VerificaRFC69B(RFC_TMP, dt);
                        CantidadRegistroQuery = 0;
                    }
                }
                // Any non-zero JustNew value makes the internal list filtered.
                bool Filtrar = ((int)JustNew) != 0;
                // Invoices are fetched only when rows were flagged and the relation is requested.
                // Otherwise dtFACTURAS keeps whatever it held before, and that table is the one
                // added below.
                if (dtBOLETINADOS != null && dtBOLETINADOS.Rows.Count > 0 && VerRelacion == VerRelacionType.Yes)
                {
                    dtFACTURAS = myrfcBAL.GetRelatedInvoicesCallBack((int)CurrentArticle == 0 ? 0 : 1, comboBoxEditOrigen.SelectedIndex, false);
                }
                // "RFCInternos" is loaded from the store after the batch updates rather than taken
                // from dtBOLETINADOS.
                dtRFCsInternos = myrfcBAL.GetListaRFC2(Filtrar);
                this.FindExtraColumns(dtRFCsInternos);

                // Unlike the individual path, this path never removes "RFCExternos", so both ID
                // tables can sit in dsVALIDATIONS together.
                if (ValidarDatatable)
                {
                    if (dsVALIDATIONS.Relations.Contains("Facturas"))
                        dsVALIDATIONS.Relations.Remove("Facturas");
                    if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                        dsVALIDATIONS.Tables.Remove("RFCInternos");
                    if (dsVALIDATIONS.Tables.Contains("Facturas"))
                        dsVALIDATIONS.Tables.Remove("Facturas");

                    dtRFCsInternos.TableName = "RFCInternos";
                    dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                    dtFACTURAS.TableName = "Facturas";
                    dsVALIDATIONS.Tables.Add(dtFACTURAS);
                }
                else
                {
                    // Even on the first run, tables are removed by name if they are already
                    // present, so Add does not fail on a duplicate name.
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
                if (VerRelacion == VerRelacionType.Yes)
                {
                    DataRelation dr = new DataRelation("Facturas", dtRFCsInternos.Columns["RFC"], dtFACTURAS.Columns["RFC"], false);
                    dsVALIDATIONS.Relations.Add(dr);
                }
                // contadorRFC is the number of source rows walked, contador is the flagged total
                // from all batches, and Lista_RFCs is their quoted list.
                GuardarBitacoraVerificacion(contadorRFC, contador, Lista_RFCs, MensajeVerificacion, "Verificacion");
                labelControlDateVerification.Invoke((System.Action)(() =>
                {
                    labelControlDateVerification.Text = DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt");
                }));
                // With 2500 source rows and 40 internal rows, the text reads "RFC verificados:
                // 2500", a line break, and then "Encontrados: 40".
                MensajeVerificacion = string.Format("RFC verificados: {0}{1}Encontrados: {2}", dt.Rows.Count, Environment.NewLine, dtRFCsInternos.Rows.Count);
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
                        MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                }

            }
            catch (Exception ex)
            {
                if (AutoVerify == AutoStart.No)
                    MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
                else
                {
                    // Automatic runs log the error and mail it with the current batch text.
                    SaveLog(@"ERROR", ex.Message);
                    SendMailError("Ocurrio un error durante la verificación: " + RFC_TMP + LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName, ex.Message);
                }
                // Both flags are set, so whatever waits on VerificacionFinalizada stops and treats
                // the run as cancelled; the wait form closes and Consultar is turned back on.
                CancelarVerificacion = true;
                VerificacionFinalizada = true;
            }
        }
        /// <summary>
        /// Sends one comma-separated batch to the service and removes from the store every ID the
        /// service did not return. Returned entries are written to dtBOLETINADOS and inserted or
        /// updated in the store. Returns how many flagged entries were handled.
        /// </summary>
        private int VerificaRFC69B(string ListaRFC, DataTable dt)
        {
            // contador counts only the flagged entries of this batch and is the return value.
            int contador = 0;
            int id_boletin;

            // The outer progress values are saved because the loop below reuses these fields for
            // the returned entries. They are restored before returning.
            int TmpTotal_A_Verificar = Total_A_Verificar;
            int TmpTotal_Encontrado = Total_Encontrado;
            DalvatixService fk = new DalvatixService();
            CLS_Articulo69B_BAL cLSCCompleta = new CLS_Articulo69B_BAL();
            // Application.DoEvents processes pending window messages on the current thread before
            // the blocking service call.
            splashScreenManager1.SetWaitFormCaption("Consultando Listas Negras SAT...");
            Application.DoEvents();
            Articulo69Bresponse[] myListaMyArticulo69 = new Articulo69Bresponse[0];
            int Reintentos = 5;
            string Mensaje2 = string.Empty;
            bool Falla = true;
            // Up to 5 attempts, 5 seconds apart, so a failing batch waits about 25 seconds in
            // total. If every attempt throws, the last error is raised to the caller.
            while (Falla && Reintentos > 0)
            {
                try
                {
                    myListaMyArticulo69 = fk.ValidateArticulo69BByListEx(ListaRFC);
                    Falla = false;
                }
                catch (Exception ex)
                {
                    Mensaje2 = ex.Message;
                    Reintentos--;
                    Thread.Sleep(5000);
                }
            }
            // Only the message of the last attempt is carried into the new exception.
            if (Falla)
                throw new Exception(Mensaje2);


            //eliminar RFCs fuera de lista negra

            foreach (var rfc in ListaRFC.Split(','))
            {
                // Matching uses exact string equality for each ID. A batch "A,B,C" that returns
                // only A deletes B and C. A null or empty result deletes every ID in the batch.
                if (myListaMyArticulo69 != null && myListaMyArticulo69.Length > 0)
                {
                    if (Array.Find(myListaMyArticulo69, element => element.RFC == rfc) == null)
                    {

                        cLSCCompleta.DeleteByRFC(rfc);
                    }
                }
                else
                {
                    cLSCCompleta.DeleteByRFC(rfc);
                }

            }

            splashScreenManager1.SetWaitFormCaption("Actualizando Encontrados...");
            Application.DoEvents();
            DataRow drnuevo;
            contador = 0;

            // For this batch, Total_A_Verificar is the number of returned entries and
            // Total_Encontrado counts the flagged ones.
            Total_A_Verificar = myListaMyArticulo69.Length;
            foreach (var myArticulo69 in myListaMyArticulo69)
            {
                // A returned entry that is not flagged is deleted from the store in the else
                // branch.
                if (myArticulo69 != null && myArticulo69.IsArticulo69)
                {
                    contador++;
                    Total_Encontrado = contador;
                    id_boletin = cLSCCompleta.ValidarRFC(myArticulo69.RFC, myArticulo69.Tipo);

                    // Unlike the individual path, this lookup passes no origin index and adds no
                    // extra columns.
                    DataTable estatusInvestigacion = cLSCCompleta.ValidarEstatusRFC(myArticulo69.RFC);

                    drnuevo = dtBOLETINADOS.NewRow();
                    drnuevo["ID"] = id_boletin;
                    drnuevo["RFC"] = myArticulo69.RFC;
                    drnuevo["RazonSocial"] = myArticulo69.RazonSocial;
                    drnuevo["Tipo"] = myArticulo69.Tipo;
                    drnuevo["InfoSATpresunto"] = myArticulo69.InfoSATpresunto;
                    drnuevo["InfoDOFpresunto"] = myArticulo69.InfoDOFpresunto;
                    drnuevo["InfoDesvirtuaron"] = myArticulo69.InfoDesvirtuaron;
                    drnuevo["InfoDefinitivo"] = myArticulo69.InfoDefinitivo;
                    // The same cutoff of years after 2000 applies here. Each date goes through
                    // ValidarFecha and then ValidarFecha2 before formatting, instead of
                    // Convert.ToDateTime.
                    if (myArticulo69.FechaSATpresunto.Year > 2000)
                        drnuevo["FechaSATpresunto"] = ValidarFecha2(ValidarFecha(myArticulo69.FechaSATpresunto.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (myArticulo69.FechaDOFpresunto.Year > 2000)
                        drnuevo["FechaDOFpresunto"] = ValidarFecha2(ValidarFecha(myArticulo69.FechaDOFpresunto.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (myArticulo69.FechaSATdesvirtuaron.Year > 2000)
                        drnuevo["FechaSATdesvirtuaron"] = ValidarFecha2(ValidarFecha(myArticulo69.FechaSATdesvirtuaron.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (myArticulo69.FechaDOFdesvirtuaron.Year > 2000)
                        drnuevo["FechaDOFdesvirtuaron"] = ValidarFecha2(ValidarFecha(myArticulo69.FechaDOFdesvirtuaron.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (myArticulo69.FechaSATdefinitivo.Year > 2000)
                        drnuevo["FechaSATdefinitivo"] = ValidarFecha2(ValidarFecha(myArticulo69.FechaSATdefinitivo.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (myArticulo69.FechaDOFdefinitivo.Year > 2000)
                        drnuevo["FechaDOFdefinitivo"] = ValidarFecha2(ValidarFecha(myArticulo69.FechaDOFdefinitivo.ToString())).ToString("yyyy-MM-dd H:mm:ss");


                    if (!string.IsNullOrEmpty(myArticulo69.Fha_Cambio_SAT))
                    {
                        if (ValidarFecha2(myArticulo69.Fha_Cambio_SAT).Year > 2000)
                            drnuevo["FechaListaSAT"] = ValidarFecha2(ValidarFecha(myArticulo69.Fha_Cambio_SAT.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    }

                    if (!string.IsNullOrEmpty(myArticulo69.Fha_Cambio_Doc))
                    {
                        if (ValidarFecha2(myArticulo69.Fha_Cambio_Doc).Year > 2000)
                            drnuevo["FechaActualizacionLista"] = ValidarFecha2(ValidarFecha(myArticulo69.Fha_Cambio_Doc.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    }

                    drnuevo["IsArticulo69"] = myArticulo69.IsArticulo69;
                    drnuevo["EstatusInvestigacion"] = estatusInvestigacion != null && estatusInvestigacion.Rows.Count > 0 ? estatusInvestigacion.Rows[0]["EstatusInvestigacion"].ToString() : "";
                    try
                    {
                        // Origen is looked up in the source table by RFC. Any exception, such as
                        // no matching row, leaves Origen empty.
                        var Setear = dt.Select("RFC='" + myArticulo69.RFC + "'");
                        drnuevo["Origen"] = Setear[0]["Origen"];
                    }
                    catch
                    {
                        drnuevo["Origen"] = "";
                    }

                    // The row is added to dtBOLETINADOS before the store write, so it stays in the
                    // grid table even if Insertar or Update throws.
                    dtBOLETINADOS.Rows.Add(drnuevo);

                    if (string.IsNullOrEmpty(Lista_RFCs))
                        Lista_RFCs = "'" + myArticulo69.RFC + "'";
                    else
                        Lista_RFCs = Lista_RFCs + ",'" + myArticulo69.RFC + "'";

                    // A stored ID of zero or less means the entry is new and is inserted; a
                    // positive ID updates the existing entry.
                    if (id_boletin <= 0)
                    {
                        cLSCCompleta.Insertar(drnuevo);
                    }
                    else
                    {
                        cLSCCompleta.Update(drnuevo);
                    }


                }
                else
                {
                    cLSCCompleta.DeleteByRFC(myArticulo69.RFC);
                }
                // Breaking here ends only this batch's loop. MensajeVerificacion carries
                // "Cancelado" into the run log.
                if (CancelarVerificacion)
                {
                    MensajeVerificacion = "Cancelado";
                    break;
                }
            }
            CLS_HistorialVerificacionArticulo69Info insertarHistorial = new CLS_HistorialVerificacionArticulo69Info();

            // The saved values are restored so that the outer batch progress resumes where it was.
            Total_A_Verificar = TmpTotal_A_Verificar;
            Total_Encontrado = TmpTotal_Encontrado;
            // The count of flagged entries handled is returned.
            return contador;
        }
    }
}
