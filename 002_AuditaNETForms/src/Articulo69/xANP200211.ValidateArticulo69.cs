/*
 * Runs the Articulo 69 and 69B verification for one WinForms form and prepares its grids, filters
 * and reports. The verification methods build a quoted, comma-separated list of RFC values (from
 * the text box, or from rows returned by the business layer) and ask the business-layer classes
 * for matching rows. Rows flagged IsArticulo69 are inserted or updated and the rest are deleted by
 * RFC. The resulting tables go into the shared dsVALIDATIONS DataSet as "RFCExternos" or
 * "RFCInternos", a log entry is written through GuardarBitacoraVerificacion, and the flags
 * VerificacionFinalizada, CancelarVerificacion and ValidarDatatable are set. The individual runs
 * clone dtBOLETINADOS, so it must already be loaded, for example by ValidateGeneralArticulo69. The
 * other methods change investigation status, lay out and filter the grids, export a grid to Excel,
 * and email the rows that have no status.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Security.AccessControl;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BusinessLayer;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200211 : eBookGeneralRibbonForm
    {
        #region Other Methods

        /// <summary>
        /// Checks the RFC values typed one per line in textBoxListaEFC against the 69B business
        /// layer and saves or removes each returned row. Lines "AAA" and "B'C" become the list
        /// 'AAA','B''C', which is passed to GetBoletinadosRFC. Each returned row is then handled by
        /// its IsArticulo69 flag. Every path ends with VerificacionFinalizada set to true,
        /// including the empty-input path, the no-rows path and any exception, so code that waits
        /// on that flag is always released.
        /// </summary>
        private void ValidateIndividualArticulo69B()
        {
            try
            {
                // Plantilla collects the quoted list; it stays empty when the text box has no
                // non-blank lines, and that sends the method to the cancelled branch at the end.
                var Plantilla = string.Empty;
                // Cuantas and the counter i declared below are never changed here, so the log
                // entry always receives 0 for both.
                var Cuantas = 0;
                var dtCuantasHay = new DataTable();
                DataTable dtTempFacturasTemp;
                CLS_Articulo69B_BAL Articulo69_BAL;
                var ListaRFCsInternos = string.Empty;
                var Mensaje = "OK";

                Articulo69_BAL = new CLS_Articulo69B_BAL();
                // The text is split only on CRLF, and empty entries are dropped, so blank lines
                // vanish. Values joined by a lone LF stay together as one entry, and spaces around
                // a value are kept.
                var ListaRFC = textBoxListaEFC.Text.Split(new string[] { "\r\n" },
                    StringSplitOptions.RemoveEmptyEntries);

                foreach (var Ee in ListaRFC)
                {
                    if (string.IsNullOrEmpty(Plantilla))
                    {
                        // Single quotes inside a value are doubled so the value stays inside its
                        // own quotes in the list.
                        Plantilla += string.Format("'{0}'", Ee.Replace("'", "''"));
                    }
                    else
                    {
                        Plantilla += string.Format(",'{0}'", Ee.Replace("'", "''"));
                    }
                }

                // A null DataSource casts to null and is skipped below; a DataSource of another
                // type throws here and ends in the catch.
                dtTempFacturasTemp = (DataTable)gridControl2.DataSource;
                // Clone copies only the schema of dtBOLETINADOS, so dtBOLETINADOS must already be
                // loaded; if it is null this throws and the catch reports it.
                dtBOLETINADOSIndividual = dtBOLETINADOS.Clone();

                // Empties the table currently shown in gridControl2 so that old results are not
                // displayed alongside the new run.
                if (dtTempFacturasTemp != null)
                {
                    dtTempFacturasTemp.Clear();
                }

                if (dtBOLETINADOSIndividual != null)
                {
                    dtBOLETINADOSIndividual.Clear();
                }

                if (!string.IsNullOrEmpty(Plantilla))
                {
                    // The count comes from splitting the quoted list on commas: 'AAA','BBB' gives
                    // 2. A comma typed inside a value would count as one more entry.
                    Total_A_Verificar = Plantilla.Split(',').Length;

                    var i = 0;


                    // The lookup result replaces the cleared clone, so from here on the table's
                    // columns are the ones GetBoletinadosRFC returns.
                    dtBOLETINADOSIndividual = Articulo69_BAL.GetBoletinadosRFC(Plantilla);
                    if (dtBOLETINADOSIndividual != null && dtBOLETINADOSIndividual.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dtBOLETINADOSIndividual.Rows)
                        {
                            // Total_Encontrado is not reset at the start of the method, so it
                            // keeps counting up from its previous value until it is overwritten
                            // after the loop.
                            Total_Encontrado++;
                            if (Convert.ToBoolean(dr["IsArticulo69"]))
                            {
                                // An ID of 0 means the row is not yet tied to a stored record.
                                // ValidarRFC is asked for an existing ID by RFC and Tipo, and that
                                // ID is written back into the row. If it is still 0 the row is
                                // inserted, otherwise it is updated under the found ID.
                                if (Convert.ToInt32(dr["ID"]) == 0)
                                {
                                    dr["ID"] = Articulo69_BAL.ValidarRFC(dr["RFC"].ToString(), dr["Tipo"].ToString());
                                    if (Convert.ToInt32(dr["ID"]) == 0)
                                    {
                                        Articulo69_BAL.Insertar(dr);
                                    }
                                    else
                                    {
                                        Articulo69_BAL.Update(dr);
                                    }
                                }
                                else
                                {
                                    Articulo69_BAL.Update(dr);
                                }

                                // Builds the list of kept RFC values in the same quoted,
                                // comma-separated form; only this list, not Plantilla, is written
                                // to the log.
                                if (string.IsNullOrEmpty(ListaRFCsInternos))
                                {
                                    ListaRFCsInternos = "'" + dr["RFC"] + "'";
                                }
                                else
                                {
                                    ListaRFCsInternos += ",'" + dr["RFC"] + "'";
                                }
                            }
                            else
                            {
                                // Rows whose IsArticulo69 flag is false are deleted by RFC, yet
                                // they stay in dtBOLETINADOSIndividual and are still shown under
                                // "RFCExternos".
                                Articulo69_BAL.DeleteByRFC(dr["RFC"].ToString());
                            }
                        }

                        // The cancel flag does not stop the loop above; it only changes the
                        // message written to the log from "OK" to "Cancelado".
                        if (CancelarVerificacion)
                        {
                            Mensaje = "Cancelado";
                        }


                        // A DataSet rejects a second table with the same name, so any
                        // "RFCExternos" table from an earlier run is removed first.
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

                        // Writes the log entry of type "Verificacion" with the kept RFC list and
                        // the message; the two counters passed in are both 0.
                        GuardarBitacoraVerificacion(i, Cuantas, ListaRFCsInternos, Mensaje, "Verificacion");

                        // Sets the found count equal to the total after logging, so anything
                        // reading the two counters sees them match once the run ends.
                        Total_Encontrado = Total_A_Verificar;


                        VerificarbarButtonItem.Enabled = true;
                        VerificacionFinalizada = true;

                        // If hilo1 is the thread running this code, Abort raises
                        // ThreadAbortException here. The inner catch shows the cancel notice, the
                        // runtime raises the exception again at the end of that catch, and the
                        // outer catch then skips its error box for that type.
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
                    else
                    {
                        // Nothing matched the list, so the run is marked cancelled and finished
                        // without any table added or any log entry written.
                        CancelarVerificacion = true;
                        VerificacionFinalizada = true;
                    }
                }
                else
                {
                    CancelarVerificacion = true;
                    VerificacionFinalizada = true;
                }
            }
            catch (Exception ex)
            {
                // On any error the button comes back and both flags are set, so the form is left
                // ready for another run. An abort does not show an error box, because it is the
                // expected end of a cancelled run.
                VerificarbarButtonItem.Enabled = true;
                CancelarVerificacion = true;
                VerificacionFinalizada = true;
                if (!(ex is ThreadAbortException))
                {
                    MessageBox.Show("ValidateIndividualArticulo69B: " + ex.Message);
                }
            }
        }

        /// <summary>
        /// Sets the investigation status Estatus on every row of dtRFCsInternos whose Marcar is
        /// true, after the user confirms. The marked rows' IDs are joined as "12,15,20" and passed
        /// to CambiarEstatusInvestigacion of the 69 or 69B business class. On xtraTabPage1 the rows
        /// are unmarked and InitData reloads the data. On any other tab the RFC list in the text
        /// box is read again and dtRFCsInternos is reloaded into the DataSet and rebound to
        /// gridControl2. No marked rows shows a notice and returns without changes.
        /// </summary>
        private void ActualizarEstatus(string Estatus)
        {
            try
            {

                string RFCs = string.Empty;
                string IDs = string.Empty;
                string Plantilla = string.Empty;
                DataRow[] RowMarcados;
                // string.Format writes the boolean as True, giving the filter "Marcar = True",
                // which DataTable.Select reads as a boolean comparison.
                var Filtro = string.Format("Marcar = {0}", true);
                // Select returns a fixed array of matching rows, so changing Marcar inside the
                // loops below does not affect which rows are processed. A null dtRFCsInternos
                // throws here and the catch shows the message.
                RowMarcados = dtRFCsInternos.Select(Filtro);
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    if (RowMarcados.Length == 0)
                    {
                        MessageBox.Show("No se ha seleccionado ningun RFC para el Estatus [" + Estatus + "].");
                        return;
                    }
                    // The question reads "... El RFC seleccionado? " for one row and "... Los [3]
                    // RFCs seleccionados?" for three rows; only a Yes answer goes on.
                    if (MessageBox.Show(
                            "¿Desea Cambiar al Estatus [" + Estatus + "]" +
                            (RowMarcados.Length == 1 ? " El " : " Los ") +
                            (RowMarcados.Length != 1 ? "[" + RowMarcados.Length + "] RFCs seleccionados?" : "RFC seleccionado? "),
                        "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) ==
                        DialogResult.Yes)
                    {
                        foreach (DataRow dr in RowMarcados)
                        {
                            // IDs holds only the current row's ID, and RFCs gathers the IDs, not
                            // the RFC values, into a comma-separated string.
                            IDs = dr["ID"].ToString();
                            if (string.IsNullOrEmpty(RFCs))
                            {
                                RFCs = IDs;
                            }
                            else
                            {
                                RFCs = RFCs + "," + IDs;
                            }

                            // The mark is cleared only in memory, so these rows are not selected
                            // again if the method runs before the data is reloaded.
                            dr["Marcar"] = false;
                        }

                        var Articulo69_BAL = new CLS_Articulo69BAL();
                        var Articulo69Super_BAL = new CLS_Articulo69B_BAL();
                        // Any article type other than Articulo69 goes to the 69B business class.
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            Articulo69_BAL.CambiarEstatusInvestigacion(RFCs, Estatus);
                        }
                        else
                        {
                            Articulo69Super_BAL.CambiarEstatusInvestigacion(RFCs, Estatus);
                        }
                        // The flag is cleared before InitData runs; ValidateGeneralArticulo69 sets
                        // it back to true after it re-adds "RFCInternos".
                        ValidarDatatable = false;
                        InitData();
                    }
                }
                else
                {
                    if (RowMarcados.Length == 0)
                    {
                        MessageBox.Show("No se ha seleccionado ningun RFC para el Estatus [" + Estatus + "].");
                        return;
                    }
                    if (MessageBox.Show(
                            "¿Desea Cambiar al Estatus [" + Estatus + "]" +
                            (RowMarcados.Length == 1 ? " El " : " Los ") +
                            (RowMarcados.Length != 1 ? "[" + RowMarcados.Length + "] RFCs seleccionados?" : "RFC seleccionado? "),
                        "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) ==
                        DialogResult.Yes)
                    {
                        // Unlike the verification methods, this split keeps empty entries, so a
                        // trailing CRLF adds an empty quoted value: "AAA\r\n" gives 'AAA',''.
                        var ListaRFC = textBoxListaEFC.Text.Split(new[] { "\r\n" },
                            StringSplitOptions.None);
                        for (int i = 0; i < ListaRFC.Length; i++)
                        {
                            if (string.IsNullOrEmpty(Plantilla))
                            {
                                Plantilla = "'" + ListaRFC[i].Replace("'", "''") + "'";
                            }
                            else
                            {
                                Plantilla = Plantilla + ",'" + ListaRFC[i].Replace("'", "''") + "'";
                            }
                        }

                        // On this tab the marked rows are not unmarked, because dtRFCsInternos is
                        // replaced by a freshly loaded table a few lines down.
                        foreach (DataRow dr in RowMarcados)
                        {
                            IDs = dr["ID"].ToString();
                            var RFC = dr["RFC"].ToString();
                            if (string.IsNullOrEmpty(RFCs))
                            {
                                RFCs = IDs;
                            }
                            else
                            {
                                RFCs = RFCs + "," + IDs;
                            }
                        }

                        var Articulo69_BAL = new CLS_Articulo69BAL();
                        var Articulo69Super_BAL = new CLS_Articulo69B_BAL();
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            Articulo69_BAL.CambiarEstatusInvestigacion(RFCs, Estatus);
                        }
                        else
                        {

                            Articulo69Super_BAL.CambiarEstatusInvestigacion(RFCs, Estatus);
                        }

                        // Reloads dtRFCsInternos for the same RFC list, using the same business
                        // class that was chosen for the status change.
                        switch (CurrentArticle)
                        {
                            case ArticleType.Articulo69:
                                dtRFCsInternos = Articulo69_BAL.GetListaRFC(Plantilla);
                                break;
                            default:
                                dtRFCsInternos = Articulo69Super_BAL.GetListaRFC(Plantilla);
                                break;
                        }

                        // When the flag is set, the DataSet is expected to hold both "RFCInternos"
                        // and "Facturas". Tables.Remove throws for a missing name, and a table
                        // that belongs to a relation cannot be removed, so the "Facturas" relation
                        // is dropped first. A missing table ends in the catch.
                        if (ValidarDatatable)
                        {
                            if (dsVALIDATIONS.Relations.Contains("Facturas"))
                            {
                                dsVALIDATIONS.Relations.Remove("Facturas");
                            }
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                            dsVALIDATIONS.Tables.Remove("Facturas");
                            dtRFCsInternos.TableName = "RFCInternos";
                            dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                            ValidarDatatable = true;
                        }
                        else
                        {
                            // With the flag clear, the new table is added directly; if an
                            // "RFCInternos" table is still in the DataSet, the Add throws a
                            // duplicate-name error and the catch reports it.
                            dtRFCsInternos.TableName = "RFCInternos";
                            dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                            ValidarDatatable = true;
                        }
                        // The grid is bound to the "RFCInternos" table by name.
                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        // Redraws the grid so it shows the rows of the newly loaded table.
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
        /// Places the same list of columns, in the same order, on both RFCSgridView and
        /// gridViewBoletinados and makes them visible. Position i runs 0 to 11 for the 12 Articulo
        /// 69 names and 0 to 17 for the 18 Articulo 69B names. Columns not in the chosen list keep
        /// their current visibility. A name missing from either grid's columns makes this method
        /// throw, and nothing here catches that.
        /// </summary>
        private void CargarCamposArticulo69AND69B()
        {
            var i = 0;

            // Diferentes Columnas de Artículo 69 y 69B
            // Y le asignar las posiciones
            var Articulo69ColumnsToShow = new string[]
            {
                "Marcar",
                "ID",
                "RFC",
                "RazonSocial",
                "EstatusInvestigacion",
                "Tipo",
                "Message",
                "Persona",
                "FechaInicial",
                "FechaPublicacion",
                "Origen",
                "Adjuntos"
            };
            var Articulo69BColumnsToShow = new string[]
            {
                "Marcar",
                "ID",
                "RFC",
                "RazonSocial",
                "EstatusInvestigacion",
                "Tipo",
                "InfoSATpresunto",
                "InfoDOFpresunto",
                "InfoDesvirtuaron",
                "InfoDefinitivo",
                "FechaSATpresunto",
                "FechaDOFpresunto",
                "FechaSATdesvirtuaron",
                "FechaDOFdesvirtuaron",
                "FechaSATdefinitivo",
                "FechaDOFdefinitivo",
                "Origen",
                "Adjuntos"
            };

            // Only ArticleType.Articulo69 gets the first list; every other article type gets the
            // 69B list.
            if (CurrentArticle == ArticleType.Articulo69)
            {
                foreach (var item in Articulo69ColumnsToShow)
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
                foreach (var item in Articulo69BColumnsToShow)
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
        /// Reloads all flagged rows for the origin chosen in comboBoxEditOrigen into dtBOLETINADOS,
        /// which the individual runs later clone. Rows flagged IsArticulo69 feed a de-duplicated
        /// RFC list used for the log. dtRFCsInternos is then reloaded in full and placed in
        /// dsVALIDATIONS as "RFCInternos". The method ends by setting ValidarDatatable, writing the
        /// log and marking the run finished.
        /// </summary>
        private void ValidateGeneralArticulo69()
        {
            var i = 0;
            var Cuantas = 0;
            var dtCuantasHay = new DataTable();
            CLS_Articulo69BAL Articulo69_BAL;
            var RFCsInternos = string.Empty;
            var Mensaje = "OK";

            var gmaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
            try
            {
                // Both tables are cleared before reloading, so a grid bound to either one shows no
                // rows while the query runs.
                if (dtBOLETINADOS != null)
                {
                    dtBOLETINADOS.Clear();
                }

                if (dtRFCsInternos != null)
                {
                    dtRFCsInternos.Clear();
                }
                Articulo69_BAL = new CLS_Articulo69BAL();

                // The origin is passed as the combo's position, so -1 is passed when nothing is
                // selected.
                dtBOLETINADOS = Articulo69_BAL.GetBoletinados(comboBoxEditOrigen.SelectedIndex);
                // Rows.Count is read before the null checks below, so a null result throws here
                // and ends in the catch.
                Total_A_Verificar = dtBOLETINADOS.Rows.Count;

                var list = new List<string>();
                if (dtBOLETINADOS != null)
                {
                    if (dtBOLETINADOS.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dtBOLETINADOS.Rows)
                        {
                            Total_Encontrado++;
                            if (Convert.ToBoolean(dr["IsArticulo69"]))
                            {
                                // The comparison uses upper case, but the list stores the first
                                // spelling seen: rows "abc" and then "ABC" add only 'abc', and add
                                // it once.
                                if (!list.Contains(dr["RFC"].ToString().ToUpper()))
                                {
                                    list.Add(dr["RFC"].ToString().ToUpper());
                                    if (string.IsNullOrEmpty(RFCsInternos))
                                    {
                                        RFCsInternos = "'" + dr["RFC"] + "'";
                                    }
                                    else
                                    {
                                        RFCsInternos += ",'" + dr["RFC"] + "'";
                                    }
                                }
                            }
                        }
                    }
                }
                if (dtBOLETINADOS != null)
                {
                    var RFCs = dtBOLETINADOS.Rows.Count;

                    // This GetListaRFC call has no argument, unlike the filtered call in
                    // ActualizarEstatus, and its result becomes the new "RFCInternos" table.
                    dtRFCsInternos = Articulo69_BAL.GetListaRFC();
                    // Both branches remove any existing "RFCInternos" table before adding the new
                    // one, so repeated runs do not hit a duplicate-name error; they differ only in
                    // setting the flag.
                    if (ValidarDatatable)
                    {
                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                        {
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                        }
                        // Sacando datos de la bd. de los RFCs Internos
                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                    }
                    else
                    {
                        if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
                        {
                            dsVALIDATIONS.Tables.Remove("RFCInternos");
                        }
                        // Sacando datos de la bd. de los RFCs Internos
                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                        ValidarDatatable = true;
                    }
                }

                if (!ValidarDatatable)
                {
                    ValidarDatatable = true;
                }
                Total_Encontrado = Total_A_Verificar;
                GuardarBitacoraVerificacion(i, Cuantas, RFCsInternos, Mensaje, "Verificacion");
                VerificarbarButtonItem.Enabled = true;
                // This run also disables the Cancelar button, which the individual runs leave
                // unchanged.
                CancelarbarButtonItem.Enabled = false;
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
                // On error only a message box is shown here, so VerificacionFinalizada and both
                // buttons keep the values they had when the exception was thrown.
                MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
            }
        }

        /// <summary>
        /// Emails the rows of dtRFCsInternos that have an empty or null EstatusInvestigacion, as an
        /// .xls attachment with a body built by the 69 or 69B business class. Nothing is sent when
        /// the configured SMTP login is empty or equals the fixed demo login, or when no row lacks
        /// a status. The attachment is saved under a Temp folder in the current directory and
        /// deleted after sending. Any failure is raised again as a new exception that keeps only
        /// the original message.
        /// </summary>
        private void SendEmailResult()
        {
            try
            {
                // Get Email Config
                var CompaniaBAL = new CLS_CompaniaBAL();
                // CompanyInfo is a form-level field, so this call also refreshes the company data
                // that other code in the form reads; its Rfc names the attachment.
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                var stEmail = new CLS_EstuderConfigurationInfo();
                var stEmailBAL = new CLS_ClientConfiguration();
                // Assign Email Config Parameters
                stEmail = stEmailBAL.GetConfig();

                var articulo69BAL = new CLS_Articulo69BAL();
                var articulo69BBAL = new CLS_Articulo69B_BAL();

                // If is Not DemoAccount
                if (stEmail.SmtpLogin != "demo.account@mail.example" && !string.IsNullOrEmpty(stEmail.SmtpLogin))
                {
                    var CLS_EstuderConfigBAL = new CLS_ClientConfiguration();
                    // The configuration is read again here; this copy supplies the SMTP server,
                    // port, login, password and SSL setting, while stEmail supplies the
                    // recipients.
                    var CLS_EstuderConfigInfo = CLS_EstuderConfigBAL.GetConfig();
                    var Plantilla = string.Empty;

                    // Get RFCs without investigation status
                    var rows = dtRFCsInternos.Select("EstatusInvestigacion = '' or EstatusInvestigacion is null");

                    var xFacturas = new DataTable();
                    #region DataTable

                    if (CurrentArticle == ArticleType.Articulo69)
                    {
                        // Columns added by name alone are string columns, so dates and flags
                        // copied in below are stored as text in the attachment table.
                        xFacturas.Columns.Add("ID");
                        xFacturas.Columns.Add("RFC");
                        xFacturas.Columns.Add("RazonSocial");
                        xFacturas.Columns.Add("Tipo");
                        xFacturas.Columns.Add("IsArticulo69");
                        xFacturas.Columns.Add("EstatusInvestigacion");
                        xFacturas.Columns.Add("Message");
                        xFacturas.Columns.Add("Persona");
                        xFacturas.Columns.Add("FechaInicial");
                        xFacturas.Columns.Add("FechaPublicacion");
                        xFacturas.Columns.Add("Origen");
                        xFacturas.Columns.Add("Marcar");

                        if (rows != null && rows.Length > 0)
                        {
                            foreach (var dr in rows)
                            {
                                var row = xFacturas.NewRow();
                                row["ID"] = dr["ID"];
                                row["RFC"] = dr["RFC"];
                                row["RazonSocial"] = dr["RazonSocial"];
                                row["Tipo"] = dr["Tipo"];
                                row["IsArticulo69"] = dr["IsArticulo69"];
                                row["EstatusInvestigacion"] = dr["EstatusInvestigacion"];
                                row["Message"] = dr["Message"];
                                row["Persona"] = dr["Persona"];
                                row["FechaInicial"] = dr["FechaInicial"];
                                row["FechaPublicacion"] = dr["FechaPublicacion"];
                                row["Origen"] = dr["Origen"];
                                row["Marcar"] = dr["Marcar"];
                                xFacturas.Rows.Add(row);
                            }
                        }
                    }
                    else
                    {
                        // The 69B layout leaves out Message, Persona, FechaInicial and
                        // FechaPublicacion and adds the presunto, desvirtuaron and definitivo
                        // columns, so the source table must have every column named here.
                        xFacturas.Columns.Add("ID");
                        xFacturas.Columns.Add("RFC");
                        xFacturas.Columns.Add("RazonSocial");
                        xFacturas.Columns.Add("Tipo");
                        xFacturas.Columns.Add("InfoSATpresunto");
                        xFacturas.Columns.Add("InfoDOFpresunto");
                        xFacturas.Columns.Add("InfoDesvirtuaron");
                        xFacturas.Columns.Add("InfoDefinitivo");
                        xFacturas.Columns.Add("FechaSATpresunto");
                        xFacturas.Columns.Add("FechaDOFpresunto");
                        xFacturas.Columns.Add("FechaSATdesvirtuaron");
                        xFacturas.Columns.Add("FechaDOFdesvirtuaron");
                        xFacturas.Columns.Add("FechaSATdefinitivo");
                        xFacturas.Columns.Add("FechaDOFdefinitivo");
                        xFacturas.Columns.Add("IsArticulo69");
                        xFacturas.Columns.Add("EstatusInvestigacion");
                        xFacturas.Columns.Add("Origen");
                        xFacturas.Columns.Add("Marcar");

                        if (rows != null && rows.Length > 0)
                        {
                            foreach (var dr in rows)
                            {
                                var row = xFacturas.NewRow();
                                row["ID"] = dr["ID"];
                                row["RFC"] = dr["RFC"];
                                row["RazonSocial"] = dr["RazonSocial"];
                                row["Tipo"] = dr["Tipo"];
                                row["InfoSATpresunto"] = dr["InfoSATpresunto"];
                                row["InfoDOFpresunto"] = dr["InfoDOFpresunto"];
                                row["InfoDesvirtuaron"] = dr["InfoDesvirtuaron"];
                                row["InfoDefinitivo"] = dr["InfoDefinitivo"];
                                row["FechaSATpresunto"] = dr["FechaSATpresunto"];
                                row["FechaDOFpresunto"] = dr["FechaDOFpresunto"];
                                row["FechaSATdesvirtuaron"] = dr["FechaSATdesvirtuaron"];
                                row["FechaDOFdesvirtuaron"] = dr["FechaDOFdesvirtuaron"];
                                row["FechaSATdefinitivo"] = dr["FechaSATdefinitivo"];
                                row["FechaDOFdefinitivo"] = dr["FechaDOFdefinitivo"];
                                row["IsArticulo69"] = dr["IsArticulo69"];
                                row["EstatusInvestigacion"] = dr["EstatusInvestigacion"];
                                row["Origen"] = dr["Origen"];
                                row["Marcar"] = dr["Marcar"];
                                xFacturas.Rows.Add(row);
                            }
                        }
                    }

                    #endregion
                    if (xFacturas != null)
                    {
                        // With no rows missing a status, no file is written and no email is sent.
                        if (xFacturas.Rows.Count > 0)
                        {
                            var Seubjet = CurrentArticle == ArticleType.Articulo69
                                ? "Reporte de Estados de RFCs bajo el Articulo 69"
                                : "Reporte de Estados de RFCs bajo el Articulo 69B";
                            Plantilla = CurrentArticle == ArticleType.Articulo69
                                ? articulo69BAL.GetPlantillaArticulo69(xFacturas)
                                : articulo69BBAL.GetPlantillaArticulo69B(xFacturas);
                            // The date parts are not zero-padded, so month 1 with day 12 and month
                            // 11 with day 2 both produce "112", and two runs in the same second
                            // produce the same name. The Temp folder must already exist under the
                            // current directory.
                            var filename = string.Format("{0}{1}{2}_{3}{4}{5}{6}{7}{8}.xls",
                                Environment.CurrentDirectory, @"\Temp\", CompanyInfo.Rfc,
                                DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day,
                                DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
                            // The table is saved to disk before sending because the email takes
                            // its attachment by file path.
                            CLS_Excel.Save2ExcelFile(xFacturas, filename);
                            var adjuntos = new List<string>();
                            adjuntos.Add(filename);

                            var recipient = new List<string>();

                            // Administrator addresses are split on ';' and each piece is added as
                            // it is, so "a;b;" adds an empty third recipient; with no
                            // administrator address the SMTP login receives the report.
                            if (!string.IsNullOrEmpty(stEmail.AdministratorEmail.ToString()))
                            {
                                var mails = stEmail.AdministratorEmail.ToString().Split(';');
                                foreach (var mail in mails)
                                {
                                    recipient.Add(mail);
                                }
                            }
                            else
                            {
                                recipient.Add(stEmail.SmtpLogin.ToString());
                            }

                            // The SMTP login is passed both as the account and as the sender, and
                            // the subject text is passed twice.
                            CLS_Email.SendEmailMessage(CLS_EstuderConfigInfo.SmtpServer,
                                CLS_EstuderConfigInfo.SmtpPort,
                                CLS_EstuderConfigInfo.SmtpLogin,
                                CLS_EstuderConfigInfo.SmtpPass,
                                CLS_EstuderConfigInfo.SmtpLogin, Seubjet, recipient,
                                Seubjet, Plantilla, false, true, adjuntos,
                                CLS_EstuderConfigInfo.SmtpSSL);
                            // A failed delete is ignored, so a file left behind does not turn an
                            // email that was already sent into an error.
                            try
                            {
                                if (File.Exists(filename))
                                {
                                    File.Delete(filename);
                                }
                            }
                            catch
                            {
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept, with the method name in front of it, so the caller
                // sees a plain Exception without the original type or stack trace.
                throw new Exception("SendEmailResult: " + ex.Message);
            }
        }

        /// <summary>
        /// Works like ValidateIndividualArticulo69B, but uses the Articulo 69 business class for
        /// the lookup, the ID check, the insert, the update and the delete. The RFC list from the
        /// text box is quoted and checked, rows flagged IsArticulo69 are saved and the rest are
        /// deleted by RFC. The result is stored as "RFCExternos" and the run is logged and marked
        /// finished. Every path, including empty input and exceptions, sets VerificacionFinalizada.
        /// </summary>
        private void ValidateIndividualArticulo69()
        {
            try
            {
                var Plantilla = string.Empty;
                var Cuantas = 0;
                var dtCuantasHay = new DataTable();
                DataTable dtTempFacturasTemp;
                CLS_Articulo69BAL Articulo69_BAL;
                var ListaRFCsInternos = string.Empty;
                var Mensaje = "OK";

                Articulo69_BAL = new CLS_Articulo69BAL();
                // Only CRLF separates entries and blank lines are dropped, so the list holds one
                // quoted value for each non-empty line.
                var ListaRFC = textBoxListaEFC.Text.Split(new string[] { "\r\n" },
                    StringSplitOptions.RemoveEmptyEntries);

                foreach (var Ee in ListaRFC)
                {
                    if (string.IsNullOrEmpty(Plantilla))
                    {
                        // Doubling single quotes keeps a value such as B'C inside its own quotes
                        // as 'B''C'.
                        Plantilla += string.Format("'{0}'", Ee.Replace("'", "''"));
                    }
                    else
                    {
                        Plantilla += string.Format(",'{0}'", Ee.Replace("'", "''"));
                    }
                }

                dtTempFacturasTemp = (DataTable)gridControl2.DataSource;
                // Clone needs dtBOLETINADOS to be loaded; a null here is reported by the catch,
                // which flags the run finished.
                dtBOLETINADOSIndividual = dtBOLETINADOS.Clone();

                if (dtTempFacturasTemp != null)
                {
                    dtTempFacturasTemp.Clear();
                }

                if (dtBOLETINADOSIndividual != null)
                {
                    dtBOLETINADOSIndividual.Clear();
                }

                if (!string.IsNullOrEmpty(Plantilla))
                {
                    // The total is the number of quoted entries, found by splitting the list on
                    // commas.
                    Total_A_Verificar = Plantilla.Split(',').Length;

                    var i = 0;


                    dtBOLETINADOSIndividual = Articulo69_BAL.GetBoletinadosRFC(Plantilla);
                    if (dtBOLETINADOSIndividual != null && dtBOLETINADOSIndividual.Rows.Count > 0)
                    {
                        foreach (DataRow dr in dtBOLETINADOSIndividual.Rows)
                        {
                            // Counts the returned rows; the value is overwritten with the total
                            // once the loop ends.
                            Total_Encontrado++;
                            if (Convert.ToBoolean(dr["IsArticulo69"]))
                            {
                                // ID 0 triggers a lookup by RFC and Tipo; a row still at 0
                                // afterwards is inserted, and a row with a found or existing ID is
                                // updated.
                                if (Convert.ToInt32(dr["ID"]) == 0)
                                {
                                    dr["ID"] = Articulo69_BAL.ValidarRFC(dr["RFC"].ToString(), dr["Tipo"].ToString());
                                    if (Convert.ToInt32(dr["ID"]) == 0)
                                    {
                                        Articulo69_BAL.Insertar(dr);
                                    }
                                    else
                                    {
                                        Articulo69_BAL.Update(dr);
                                    }
                                }
                                else
                                {
                                    Articulo69_BAL.Update(dr);
                                }

                                if (string.IsNullOrEmpty(ListaRFCsInternos))
                                {
                                    ListaRFCsInternos = "'" + dr["RFC"] + "'";
                                }
                                else
                                {
                                    ListaRFCsInternos += ",'" + dr["RFC"] + "'";
                                }
                            }
                            else
                            {
                                // Rows whose flag is false are deleted by RFC but remain in the
                                // table added to the DataSet below.
                                Articulo69_BAL.DeleteByRFC(dr["RFC"].ToString());
                            }
                        }

                        if (CancelarVerificacion)
                        {
                            Mensaje = "Cancelado";
                        }


                        // Any previous "RFCExternos" table is removed first so the Add below does
                        // not throw a duplicate-name error.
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

                        // The two counters passed to the log are both still 0 here; the kept RFC
                        // list and the "OK" or "Cancelado" message carry the result.
                        GuardarBitacoraVerificacion(i, Cuantas, ListaRFCsInternos, Mensaje, "Verificacion");

                        Total_Encontrado = Total_A_Verificar;


                        VerificarbarButtonItem.Enabled = true;
                        VerificacionFinalizada = true;

                        // With cancel requested, aborting hilo1 from its own thread shows the
                        // cancel notice; the abort is then raised again and ends quietly in the
                        // outer catch.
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
                    else
                    {
                        CancelarVerificacion = true;
                        VerificacionFinalizada = true;
                    }
                }
                else
                {
                    // Empty input marks the run cancelled and finished without querying, saving
                    // anything or writing a log entry.
                    CancelarVerificacion = true;
                    VerificacionFinalizada = true;
                }
            }
            catch (Exception ex)
            {
                VerificarbarButtonItem.Enabled = true;
                CancelarVerificacion = true;
                VerificacionFinalizada = true;
                if (!(ex is ThreadAbortException))
                {
                    MessageBox.Show("ValidateIndividualArticulo69: " + ex.Message);
                }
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
        /// Exports GridC to an .xls file at FileName and, by default, opens the file and tells the
        /// user the export is done. Before exporting, both views are set to leave out footers and
        /// print styles, to expand all details and groups, and to size columns by AutoSize. The
        /// WYSIWYG export goes through the grid's print pipeline, so these print options shape the
        /// file.
        /// </summary>
        private void ExportToExcel(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, DevExpress.XtraGrid.Views.Grid.GridView DataViewDetail, DevExpress.XtraGrid.GridControl GridC, bool AutoSize, bool OpenFile = true)
        {
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            // AutoPopulateColumns makes each view create columns from its data source when that
            // source is assigned, so later rebinding can add columns these views did not have.
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            DataViewDetail.OptionsPrint.PrintFooter = false;
            DataViewDetail.OptionsPrint.UsePrintStyles = false;
            DataViewDetail.OptionsPrint.AutoWidth = AutoSize;
            DataViewDetail.OptionsPrint.ExpandAllDetails = true;
            DataViewDetail.OptionsPrint.ExpandAllGroups = true;
            DataViewDetail.OptionsBehavior.AutoPopulateColumns = true;
            DataViewDetail.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            // The extended XLS options are used through their base type; the WYSIWYG mode exports
            // the grid as it prints rather than as raw data.
            DevExpress.XtraPrinting.XlsExportOptions EO = new DevExpress.XtraPrinting.XlsExportOptionsEx { ExportType = DevExpress.Export.ExportType.WYSIWYG };
            GridC.ExportToXls(FileName, EO);
            if (OpenFile)
            {
                // The file is opened with the program the system associates with .xls files; if
                // none is registered this call throws, and the method does not catch it.
                System.Diagnostics.Process.Start(FileName);
                MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
            }
        }
        #endregion
    }
}
