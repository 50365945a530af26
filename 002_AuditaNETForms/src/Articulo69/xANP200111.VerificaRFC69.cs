/*
 * Checks supplier and client RFCs against the SAT lists through a web service, records every
 * flagged RFC in the local store, and rebuilds the grid's RFC and invoice tables. VerificaRFC69
 * checks a comma-separated list in one service call, while ValidateGeneralArticulo69 calls the
 * service once per RFC and then rebuilds the DataSet itself. ActualizarEstatus changes the
 * investigation status of the marked rows and refreshes the same tables.
 * CargarCamposArticulo69AND69B reports the column names through the background callback. The
 * methods share the form's tables dtBOLETINADOS, dtRFCsInternos and dtFACTURAS, the DataSet
 * dsVALIDATIONS, the ValidarDatatable flag, the progress counters and the CancelarVerificacion
 * flag.
 */
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Menu;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraPrinting;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Data;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;
using Core = LORVAVEX.MINETRA.Satelites.AuditaNET.Core;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200111 : XtraForm
    {
        /// <summary>
        /// Sends the whole list in one service call and deletes every listed RFC the response does
        /// not contain. It adds each flagged response to dtBOLETINADOS, inserts or updates it in
        /// storage and appends its quoted RFC to the Lista_RFCs field. The return value is the
        /// number of responses received, not the number flagged.
        /// </summary>
        private int VerificaRFC69(string ListaRFC, DataTable dt)
        {
            int resultado = 0;
            int existe = 0;
            CLS_Articulo69BAL BAL;
            DataRow row;
            // The caller's progress counters are saved here because the loop below overwrites
            // them, and they are restored just before the return.
            int TotalVerificar = this.Total_A_Verificar;
            int EncontradoVerificar = this.Total_Encontrado;

            //Instanciamos al WS de Dalvatix
            var WSFactura = new DalvatixService();

            BAL = new CLS_Articulo69BAL();

            CLS_EventLog.AppendToLogFile(string.Format("Consultando Listas Negras SAT...", new object[0]));
            splashScreenManager1.SetWaitFormCaption("Consultando Listas Negras SAT...");
            Application.DoEvents();

            // Starting from an empty array means that if every retry fails, the loops below see
            // zero responses.
            Articulo69response[] @object = new Articulo69response[0];
            //Llamado al Servicio Web Service
            int timesToRetry = 5;
            string lastError = string.Empty;
            bool shouldRetry = true;
            // Up to 5 attempts, with a 5-second pause on the calling thread after each failure.
            // After the fifth failure the loop ends and @object keeps its last value.
            while (shouldRetry && timesToRetry > 0)
            {
                try
                {
                    CLS_EventLog.AppendToLogFile(string.Format("Llamando WS...", new object[0]));
                    @object = WSFactura.ValidateArticulo69ByListEx(ListaRFC);

                    CLS_EventLog.AppendToLogFile(string.Format("Resultado WS: {0}", @object.Length.ToString()));
                    shouldRetry = false;
                }
                catch (Exception ex)
                {
                    CLS_EventLog.AppendToLogFile(string.Format("Error: {0}", ex.ToString()));
                    lastError = ex.Message;
                    timesToRetry--;
                    Thread.Sleep(5000);
                }
            }
            //Borramos de la tabla todos los que no fueron encontrados
            string[] separadoPorComas = ListaRFC.Split(',');
            for (int i = 0; i < separadoPorComas.Length; i++)
            {
                string RFC = separadoPorComas[i];
                string expectedValue = RFC;
                // When the service returns nothing, every RFC in the list is deleted.
                if (@object != null && @object.Length > 0)
                {
                    if (Array.Find(@object, delegate (Articulo69response element) { return element.RFC == expectedValue; }) == null)
                    {
                        BAL.DeleteByRFC(RFC);
                    }
                }
                else
                {
                    BAL.DeleteByRFC(RFC);
                }
            }

            CLS_EventLog.AppendToLogFile(string.Format("Actualizando Encontrados...: ", new object[0]));
            splashScreenManager1.SetWaitFormCaption("Actualizando Encontrados...");
            Application.DoEvents();

            resultado = 0;
            // While responses are processed, the progress total is the response count; the
            // original value comes back at the end.
            this.Total_A_Verificar = @object.Length;
            foreach (Articulo69response response in @object)
            {
                // Only flagged responses are stored. A returned but unflagged RFC is deleted in
                // the else branch.
                if (response != null && response.IsArticulo69)
                {
                    CLS_EventLog.AppendToLogFile(string.Format("RFC: {0}", response.RFC));
                    resultado++;
                    this.Total_Encontrado = resultado;

                    // The ValidarRFC result becomes the row ID and picks the action below: 0
                    // inserts, a positive value updates and a negative value does neither.
                    existe = BAL.ValidarRFC(response.RFC, response.Tipo);
                    DataTable dtEstatusRFC = BAL.ValidarEstatusRFC(response.RFC);
                    row = dtBOLETINADOS.NewRow();
                    row["ID"] = existe;
                    row["RFC"] = response.RFC;
                    
                    
                    row["RazonSocial"] = response.RazonSocial;
                    row["Tipo"] = response.Tipo;
                    row["Message"] = response.Message;
                    row["Persona"] = response.Persona;
                    // A year of 2000 or earlier counts as no date, and the column stays unset.
                    // Otherwise the value goes through ValidarFecha and ValidarFecha2 and is
                    // formatted. For example, 5 March 2021 09:07 becomes "2021-03-05 9:07:00",
                    // because H is not zero-padded.
                    if (response.FechaInicial.Year > 2000)
                        row["FechaInicial"] = ValidarFecha2(ValidarFecha(response.FechaInicial.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (response.FechaPublicacion.Year > 2000)
                        row["FechaPublicacion"] = ValidarFecha2(ValidarFecha(response.FechaPublicacion.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    // These dates arrive as strings, so they are checked for emptiness first.
                    // ValidarFecha2 parses them once for the year test and again for the stored
                    // value.
                    if (!string.IsNullOrEmpty(response.Fha_Cambio_SAT) && ValidarFecha2(response.Fha_Cambio_SAT).Year > 2000)
                        row["FechaListaSAT"] = ValidarFecha2(ValidarFecha(response.Fha_Cambio_SAT.ToString())).ToString("yyyy-MM-dd H:mm:ss");
                    if (!string.IsNullOrEmpty(response.Fha_Cambio_Doc) && ValidarFecha2(response.Fha_Cambio_Doc).Year > 2000)
                        row["FechaActualizacionLista"] = ValidarFecha2(ValidarFecha(response.Fha_Cambio_Doc.ToString())).ToString("yyyy-MM-dd H:mm:ss");

                    row["IsArticulo69"] = response.IsArticulo69;
                    // The status comes from the first row ValidarEstatusRFC returns, or is an
                    // empty string when there is none.
                    row["EstatusInvestigacion"] = dtEstatusRFC == null || dtEstatusRFC.Rows.Count <= 0 ? (object)"" : (object)dtEstatusRFC.Rows[0]["EstatusInvestigacion"].ToString();

                    try
                    {
                        // Origen is copied from the caller's table row with the same RFC.
                        // QuoteLiteral escapes the RFC for the Select expression. With no match,
                        // rowRFC[0] throws, the error is logged and Origen is left empty.
                        DataRow[] rowRFC = dt.Select("RFC=" + QuoteLiteral(response.RFC));

                        row["Origen"] = rowRFC[0]["Origen"];
                    }
                    catch (Exception ex)
                    {
                        CLS_EventLog.AppendToLogFile(string.Format("Error: {0}", ex.ToString()));

                        row["Origen"] = "";
                    }
                    dtBOLETINADOS.Rows.Add(row);

                    // Builds a quoted, comma-separated list, for example
                    // 'AAA010101AAA','BBB020202BBB', that is later used to fetch the RFC details.
                    if (string.IsNullOrEmpty(Lista_RFCs))
                        Lista_RFCs = QuoteLiteral(response.RFC);
                    else
                        Lista_RFCs = Lista_RFCs + "," + QuoteLiteral(response.RFC);

                    if (existe == 0)
                        BAL.Insertar(row);
                    else if (existe > 0)
                        BAL.Update(row);

                    CLS_EventLog.AppendToLogFile(string.Format("termino", new object[0]));
                }
                else
                {
                    //Lo eliminamos de la tabla para evitar problemas a futuro
                    BAL.DeleteByRFC(response.RFC);
                }
                // Cancellation is checked after each response. Breaking out leaves the remaining
                // responses unstored, but the counters are still restored and the full response
                // count is returned.
                if (this.CancelarVerificacion)
                {
                    this.MensajeVerificacion = "Cancelado";
                    break;
                }
            }
            CLS_HistorialVerificacionArticulo69Info HistorialInfo = new CLS_HistorialVerificacionArticulo69Info();
            this.Total_A_Verificar = TotalVerificar;
            this.Total_Encontrado = EncontradoVerificar;
            return @object.Length;

        }

        /// <summary>
        /// Applies Estatus to the RFC rows marked in dtRFCsInternos. On the first tab it asks for a
        /// comment, saves one history record per RFC and reloads through InitData. On the other tab
        /// it asks Yes/No, refetches the RFC and invoice tables and rebinds gridControl2.
        /// </summary>
        private void ActualizarEstatus(string Estatus)
        {
            try
            {
                string Ids = string.Empty;
                string Id = string.Empty;
                string RFC = string.Empty;
                string Justificacion = string.Empty;
                DataRow[] dr, drFac;
                // Formats as "Marcar = True", a DataTable filter for the rows whose check box is
                // set.
                string consulta = string.Format("Marcar = {0}", true);
                string Mensaje = string.Empty;
                dr = dtRFCsInternos.Select(consulta);
                // Both tables must exist here; if either is null, the outer catch reports the
                // exception.
                drFac = dtFACTURAS.Select(consulta);

                if (this.xtraTabControl1.SelectedTabPage == this.xtraTabPage1)
                {
                    #region Estatus normla
                    if (dr.Length==0)
                    {
                        MessageBox.Show("No se ha seleccionado ningun RFC para el Estatus [" + Estatus + "].");
                        return;
                    }
                    // An empty or whitespace status means the status is removed. With 3 marked
                    // rows the question ends " Los [3] RFCs seleccionados?", and with 1 row it
                    // ends " El RFC seleccionado? ".
                    if (string.IsNullOrWhiteSpace(Estatus))
                        Mensaje = "¿Desea Remover estatus a" + (dr.Length == 1 ? " El " : " Los ") + (dr.Length != 1 ? "[" + dr.Length.ToString() + "] RFCs seleccionados?" : "RFC seleccionado? ");
                    else
                        Mensaje = "¿Desea Cambiar al Estatus [" + Estatus + "]" + (dr.Length == 1 ? " El " : " Los ") + (dr.Length != 1 ? "[" + dr.Length.ToString() + "] RFCs seleccionados?" : "RFC seleccionado? ");
                    string Input = "";
                    // The text typed into the box becomes the Comentarios of every history record.
                    // Cancelling changes nothing and leaves the rows marked.
                    if (InputBox("Seleccione una opción", Mensaje, ref Input) == DialogResult.OK)
                    {
                        CLS_HistorialEstatusInvestigacionArticulo69BAL BAL = new CLS_HistorialEstatusInvestigacionArticulo69BAL();
                        CLS_HistorialEstatusInvestigacionArticulo69Info Info = new CLS_HistorialEstatusInvestigacionArticulo69Info();
                        // Joins the marked IDs without quotes, for example "12,15,20", and clears
                        // each mark.
                        foreach (DataRow item in dr)
                        {
                            Id = item["ID"].ToString();

                            if (Ids == string.Empty)
                                Ids = Id;
                            else
                                Ids = Ids + "," + Id;
                            item["Marcar"] = false;
                        }

                        CLS_Articulo69BAL BAL69 = new CLS_Articulo69BAL();
                        CLS_Articulo69B_BAL BAL69B = new CLS_Articulo69B_BAL();

                        // Any article other than Articulo69 is handled by the 69B business object.
                        if (CurrentArticle == ArticleType.Articulo69)
                            BAL69.CambiarEstatusInvestigacion(Ids, Estatus);
                        else
                            BAL69B.CambiarEstatusInvestigacion(Ids, Estatus);


                        // Each history record takes the status as read back from storage after the
                        // change, not the Estatus argument. The same Info instance is filled and
                        // saved once per row.
                        foreach (DataRow item in (CurrentArticle == ArticleType.Articulo69 ? BAL69.GetListaRFCById(Ids) : BAL69B.GetListaRFCById(Ids)).Rows)
                        {
                            Info.RFC = item["RFC"].ToString();
                            Info.Estatus = item["EstatusInvestigacion"].ToString();
                            Info.Tipo = item["Tipo"].ToString();
                            Info.Comentarios = Input;
                            Info.FechaModificacionEstatus = DateTime.Today;
                            Info.Origen = item["Origen"].ToString();
                            BAL.Save(Info);
                        }

                        //Actualizamos la tabla
                        ValidarDatatable = false;
                        // ValidarDatatable is cleared before the reload.
                        InitData();

                    }
                    #endregion
                }
                else
                {
                    #region Consulta Individual
                    if (dr.Length == 0)
                    {
                        MessageBox.Show("No se ha seleccionado ningun RFC para el Estatus [" + Estatus + "].");
                        return;
                    }
                    if (string.IsNullOrWhiteSpace(Estatus))
                        Mensaje = "¿Desea Remover estatus a" + (dr.Length == 1 ? " El " : " Los ") + (dr.Length != 1 ? "[" + dr.Length.ToString() + "] RFCs seleccionados?" : "RFC seleccionado? ");
                    else
                        Mensaje = "¿Desea Cambiar al Estatus [" + Estatus + "]" + (dr.Length == 1 ? " El " : " Los ") + (dr.Length != 1 ? "[" + dr.Length.ToString() + "] RFCs seleccionados?" : "RFC seleccionado? ");
                    if (MessageBox.Show(Mensaje, "Seleccione una opción", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        // Each line of the text box becomes one quoted entry, so "AAA\r\nBBB"
                        // gives "'AAA','BBB'". An empty line becomes an empty quoted entry.
                        string[] restlist = textBoxListaEFC.Text.Split(new[] { "\r\n" }, StringSplitOptions.None);
                        for (int i = 0; i < restlist.Length; i++)
                        {
                            if (string.IsNullOrEmpty(RFC))
                            {
                                RFC = QuoteLiteral(restlist[i]);
                            }
                            else
                            {
                                RFC = RFC + "," + QuoteLiteral(restlist[i]);
                            }


                        }
                        foreach (var item in dr)
                        {
                            Id = item["ID"].ToString();
                            if (string.IsNullOrEmpty(Ids))
                                Ids = Id;
                            else
                                Ids = Ids + "," + Id;
                        }
                        //Ponemos el checked a false todos los registros
                        foreach (var item in drFac)
                        {
                            item["Marcar"] = false;
                        }


                        CLS_Articulo69BAL BAL69 = new CLS_Articulo69BAL();
                        CLS_Articulo69B_BAL BAL69B = new CLS_Articulo69B_BAL();


                        if (CurrentArticle == ArticleType.Articulo69)
                            BAL69.CambiarEstatusInvestigacion(Ids, Estatus);
                        else
                            BAL69B.CambiarEstatusInvestigacion(Ids, Estatus);


                        //Obtenemos los 69 nuevamente
                        if (dtBOLETINADOS != null && dtBOLETINADOS.Rows.Count > 0)
                            dtFACTURAS = BAL69.GetRelatedInvoicesCallBack(CurrentArticle == ArticleType.Articulo69 ? 0 : 1, comboBoxEditorigenindividual.SelectedIndex, false);

                        // Replaces the RFC table with a fresh query for the RFCs typed in the text
                        // box.
                        dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? BAL69.GetListaRFC(RFC) : BAL69B.GetListaRFC(RFC);


                        // When the tables were added before, the relation is removed first,
                        // because a DataSet will not remove a table that a relation still uses.
                        // Both tables are then removed so that adding them under the same names
                        // does not raise a duplicate-name error. The else branch assumes neither
                        // name is present yet.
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
                            // Set so that the next rebuild removes the current tables before
                            // adding new ones.
                            ValidarDatatable = true;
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
                            // Links each RFC row to its invoices by RFC. The false argument
                            // creates no constraints, so invoices whose RFC is missing from the
                            // parent table do not throw. Without VerRelacion the tables stay
                            // unrelated.
                            DataRelation Relation = new DataRelation("Facturas", dtRFCsInternos.Columns["RFC"], dtFACTURAS.Columns["RFC"], false);
                            dsVALIDATIONS.Relations.Add(Relation);
                        }
                        // The grid binds to RFCInternos by name, wherever it sits in the set.
                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl2.RefreshDataSource();
                    }

                    #endregion

                }
            }
            catch (Exception ex)
            {
                // Any failure is shown with the method name. Statuses already changed before the
                // failure stay changed.
                MessageBox.Show("ActualizarEstatus: " + ex.Message);
            }
        }

        /// <summary>
        /// Fires one callback event per column name, in array order, with IntValue as the 0-based
        /// position; for example "RFC" goes out with 2. Articulo69 sends 12 names and every other
        /// article sends the 18 names of the 69B list.
        /// </summary>
        private void CargarCamposArticulo69AND69B()
        {
            int iStep = 0;
            string[] camposArticulos69 = new string[]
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
            string[] camposArticulos69B = new string[]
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
            if (this.CurrentArticle == ArticleType.Articulo69)
            {
                foreach (string campo69 in camposArticulos69)
                {
                    this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "CARGACAMPOSARTICULO69AND69B",
                        StrValue = campo69,
                        IntValue = iStep
                    });
                    iStep++;
                }
                return;
            }
            foreach (string campo69B in camposArticulos69B)
            {
                this.CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "CARGACAMPOSARTICULO69AND69B",
                    StrValue = campo69B,
                    IntValue = iStep
                });
                iStep++;
            }
        }
        /// <summary>
        /// Loads the RFCs for the selected origin and checks each one with its own service call. It
        /// stores the flagged RFCs and deletes the rest, fetches the related invoices and RFC
        /// details, rebuilds dsVALIDATIONS, writes the audit record and sets the summary message.
        /// </summary>
        private void ValidateGeneralArticulo69()
        {
            int chkResultado = 0;
            DataTable dt = new DataTable();
            DataRow row;
            CLS_Articulo69BAL BAL;

            // This local shadows the Lista_RFCs field, so this path builds its own list and leaves
            // the field untouched.
            string Lista_RFCs = string.Empty;
            this.MensajeVerificacion = "Ok";

            int existe;

            DalvatixService WSFactura;

            Articulo69response response = new Articulo69response();

            CLS_gMaestraSAT_BAL ID_SAT = new CLS_gMaestraSAT_BAL();
            try
            {
                if (dtFACTURAS != null)
                    dtFACTURAS.Clear();

                BAL = new CLS_Articulo69BAL();
                if (comboBoxEditOrigen.EditValue.ToString() != "Todos")
                    dt = BAL.GetSuppliersOrClient(comboBoxEditOrigen.EditValue.ToString());

                else
                    dt = BAL.GetSuppliersAndClient();

                WSFactura = new DalvatixService();

                // The tables are cleared rather than replaced, which keeps their columns.
                // dtBOLETINADOS must already exist because its NewRow is used below.
                if (dtBOLETINADOS != null)
                    dtBOLETINADOS.Clear();
                if (dtRFCsInternos != null)
                    dtRFCsInternos.Clear();

                if (dt != null && dt.Rows.Count > 0)
                {
                    int iContador = 0;
                    // Total_A_Verificar holds the total row count, and Total_Encontrado is set to
                    // the number of rows processed so far.
                    this.Total_A_Verificar = dt.Rows.Count;
                    foreach (DataRow item in dt.Rows)
                    {
                        iContador++;
                        this.Total_Encontrado = iContador;
                        //Llamado al Servicio Web Service
                        int timesToRetry = 5;
                        string RFC = item["RFC"].ToString();
                        string lastError = string.Empty;
                        bool shouldRetry = true;
                        // Same retry rule as the batch check: 5 attempts, with a 5-second pause
                        // after each failure.
                        while (shouldRetry && timesToRetry > 0)
                        {
                            try
                            {
                                response = WSFactura.ValidateArticulo69Ex(RFC);
                                shouldRetry = false;
                            }
                            catch (Exception ex)
                            {
                                lastError = ex.Message;
                                timesToRetry--;
                                Thread.Sleep(5000);
                            }
                        }

                        if (response != null && response.IsArticulo69)
                        {
                            chkResultado++;
                            // This overload also passes FechaInicial. Here any non-zero result
                            // leads to Update, so negative results update too, unlike the batch
                            // path.
                            existe = BAL.ValidarRFC(response.RFC, response.Tipo, response.FechaInicial);
                            DataTable dtEstatusRFC = BAL.ValidarEstatusRFC(response.RFC);
                            row = dtBOLETINADOS.NewRow();
                            row["ID"] = existe;
                            row["RFC"] = response.RFC;
                            row["RazonSocial"] = response.RazonSocial;
                            row["Tipo"] = response.Tipo;
                            row["Message"] = response.Message;
                            row["Persona"] = response.Persona;
                            // Unlike the batch path, these dates are formatted directly without
                            // passing through ValidarFecha.
                            if (response.FechaInicial.Year > 2000)
                                row["FechaInicial"] = response.FechaInicial.ToString("yyyy-MM-dd H:mm:ss");
                            if (response.FechaPublicacion.Year > 2000)
                                row["FechaPublicacion"] = response.FechaPublicacion.ToString("yyyy-MM-dd H:mm:ss");
                            row["IsArticulo69"] = response.IsArticulo69;
                            row["EstatusInvestigacion"] = dtEstatusRFC == null || dtEstatusRFC.Rows.Count <= 0 ? "" : dtEstatusRFC.Rows[0]["EstatusInvestigacion"].ToString();
                            // Origen comes from the source row. The list below quotes the source
                            // RFC rather than response.RFC.
                            row["Origen"] = item["Origen"].ToString();
                            dtBOLETINADOS.Rows.Add(row);

                            if (string.IsNullOrEmpty(Lista_RFCs))
                                Lista_RFCs = QuoteLiteral(RFC);
                            else
                                Lista_RFCs = Lista_RFCs + "," + QuoteLiteral(RFC);

                            if (existe == 0)
                                BAL.Insertar(row);
                            else
                                BAL.Update(row);
                        }
                        else
                        {
                            BAL.DeleteByRFC(RFC);
                        }
                        // Cancelling stops the loop early, but the tables, audit record and
                        // summary are still built from the RFCs already processed.
                        if (this.CancelarVerificacion)
                        {
                            this.MensajeVerificacion = "Cancelado";
                            break;
                        }
                    }

                    if (dtBOLETINADOS != null)
                    {
                        // Invoices are fetched only when at least one RFC was flagged; otherwise
                        // dtFACTURAS stays as the cleared table.
                        if (dtBOLETINADOS.Rows.Count > 0)
                            dtFACTURAS = BAL.GetRelatedInvoicesCallBack(CurrentArticle == ArticleType.Articulo69 ? 0 : 1, comboBoxEditOrigen.SelectedIndex, false);


                    }

                    dtRFCsInternos = BAL.GetListaRFC(Lista_RFCs);
                    // Same rebuild as in ActualizarEstatus: remove the relation, then both named
                    // tables, and add the new ones. The flag is already true in this branch.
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

                        dtRFCsInternos.TableName = "RFCInternos";
                        dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                        dtFACTURAS.TableName = "Facturas";
                        dsVALIDATIONS.Tables.Add(dtFACTURAS);
                        ValidarDatatable = true;
                    }
                    if (VerRelacion == VerRelacionType.Yes)
                    {
                        DataRelation Relation = new DataRelation("Facturas", dtRFCsInternos.Columns["RFC"], dtFACTURAS.Columns["RFC"], false);
                        dsVALIDATIONS.Relations.Add(Relation);
                    }

                    // The audit record gets the processed count, the number found, the quoted list
                    // and "Ok" or "Cancelado". The message is then replaced by a summary. For
                    // example, 40 rows with 3 hits gives "RFC Verificados: 40", a line break and "
                    // Encontrados 3". The 40 is the total row count even after a cancel.
                    GuardarBitacoraVerificacion(iContador, chkResultado, Lista_RFCs, this.MensajeVerificacion, "Verificacion");
                    this.MensajeVerificacion = string.Format("RFC Verificados: {0}{1} Encontrados {2}", dt.Rows.Count, Environment.NewLine, chkResultado);
                    this.bbtnConsultar.Enabled = true;
                    this.VerificacionFinalizada = true;

                    if (this.CancelarVerificacion)
                    {
                        try
                        {
                            // If this code runs on hilo1 itself, Abort raises ThreadAbortException
                            // right here. The catch shows the notice, and the runtime raises the
                            // exception again at the end of the catch block, which ends the
                            // thread.
                            this.hilo1.Abort();
                        }
                        catch (ThreadAbortException)
                        {
                            MessageBox.Show("La verificación a sido cancelado", "Cancelar", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Errors from any step, including the service and storage calls, are shown under
                // the label bbtnConsultar_ItemClick.
                MessageBox.Show("bbtnConsultar_ItemClick: " + ex.Message);
            }
        }

        /// <summary>
        /// Wraps the value in single quotes and doubles each embedded quote, so O'NEIL becomes
        /// 'O''NEIL'. Null becomes a pair of empty quotes. The result is valid inside
        /// DataTable.Select filters and is also used to build the RFC lists.
        /// </summary>
        private static string QuoteLiteral(string value)
        {
            return "'" + (value ?? string.Empty).Replace("'", "''") + "'";
        }


    }
}
