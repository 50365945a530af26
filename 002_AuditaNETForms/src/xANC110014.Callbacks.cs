/*
 * Turns step messages from background work into form state: splash texts, paging labels, a grid of
 * invoice records, and extra per-tax grid columns. Callback_GralCallBack drives the query screen.
 * UDATEPAG shows one page, and FINISHED builds a DataTable from m_gMaestraList and adds one
 * currency column per distinct IMP value in TAXAS. ERROR and NULLDATA only restore the form.
 * DataExcel runs every page of every business in ListBusinesses, reports MESSAGE, ERROR and
 * HIDEMESSAGE steps through callback2, and passes FileName to each GetData call before filtering
 * and opening the file. TAXAS is shared state: DataExcel overwrites it on each page, and FINISHED
 * reads it.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.Sql;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using AuditaNET.Classes;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using ClosedXML.Excel;

namespace AuditaNET.Forms
{
    public partial class xANC110014 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Records from the latest UDATEPAG or FINISHED step. Each of those steps replaces the list
        /// outright rather than appending, and GetMaestraInfo searches whatever list is current.
        /// </summary>
        private List<CLS_gMaestraInfo> m_gMaestraList;
        /// <summary>
        /// Businesses exported by DataExcel. Each one supplies a project id for the connection
        /// switch, a connection string for the queries, and a comma-separated NumPaginas whose part
        /// count sets how many pages run.
        /// </summary>
        private List<CLS_VerifyProyectsBAL.Business> ListBusinesses;
        /// <summary>
        /// Page size. It is passed as the last paging argument of both stored procedure calls and
        /// as ExportData.RowsPerSheet, so rows per query page and rows per sheet use the same
        /// number.
        /// </summary>
        int NumPag;
        #region "CONTROLES"
        /// <summary>
        /// Channel DataExcel uses to report its progress, with StepCustom values MESSAGE, ERROR and
        /// HIDEMESSAGE.
        /// </summary>
        private CLS_BackgroundCallBack callback2;
        /// <summary>
        /// Disposed by Dispose only when disposing is true and this is not null.
        /// </summary>
        private IContainer components;
        #endregion
        public CLS_gMaestraInfo GetMaestraInfo(int id)
        {
            // Linear scan that returns the first record whose ID matches, or null when none does;
            // with duplicate IDs the earlier record wins.
            foreach (var item in m_gMaestraList) { if (item.ID == id) { return item; } }
            return null;
        }
        #region "CONTROLS CLICK"
        private void RibbonControl_Click(object sender, EventArgs e)
        {
        }

        #endregion
        #region "OPERACIONES DE LA PAGINA"
        /// <summary>
        /// EVENTOS DEL CALLBACK
        /// </summary>
        /// <param name="sender">objeto que lo envía (instancia de la pagina actual)</param>
        /// <param name="e">recibe parametros por parte del objeto CLS_BackgroundResponse</param>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            // This catch also receives the rethrown FINISHED error and shows it with the prefix
            // "Callback_GralCallBack: ", so no failure from a step leaves this handler.
            try
            {
                switch (e.Response.StepCustom)
                {
                    // Controls and the splash are restored before the warning is shown, so the
                    // form is usable again once the dialog closes.
                    case "ERROR":
                        ControlsEnable();
                        SetProgramMessage(string.Empty);
                        LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;
                    case "MESSAGE":
                        // Only updates the splash texts; controls keep whatever enabled state they
                        // had.
                        LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "UDATEPAG":
                        // UDATEPAG expects Obj to be a dictionary with the keys GMAESTRASAT,
                        // holding the page's records, and NUEVALISTA, holding businesses. IntValue
                        // fills the current-page label and StrValue the last-page label.
                        var dictionary = e.Response.Obj as Dictionary<string, dynamic>;
                        m_gMaestraList = new List<CLS_gMaestraInfo>();
                        m_gMaestraList = dictionary["GMAESTRASAT"] as List<CLS_gMaestraInfo>;
                        List<CLS_VerifyProyectsBAL.Business> Nuevalista = dictionary["NUEVALISTA"] as List<CLS_VerifyProyectsBAL.Business>;
                        // With an empty business list, the project label keeps its previous text.
                        if (Nuevalista.Count > 0)
                        {
                            ProyectolabelControl.Text = Nuevalista[0].RazonSocial.ToString();
                        }
                        PagActuallabelControl.Text = e.Response.IntValue.ToString();
                        UltimaPaglabelControl.Text = e.Response.StrValue.ToString();
                        // An empty page leaves the grid showing its previous contents; only
                        // m_gMaestraList changes.
                        if (m_gMaestraList.Count > 0)
                        {

                                MostrarEnGrid(m_gMaestraList);
                                //Metodo que ordena los campos generados dentro del grid
                                resizeColumn();

                        }
                        break;
                    case "FINISHED":
                        // Unlike UDATEPAG, FINISHED expects Obj to be the record list itself, not
                        // a dictionary.
                        m_gMaestraList = new List<CLS_gMaestraInfo>();
                        m_gMaestraList = e.Response.Obj as List<CLS_gMaestraInfo>;

                        try
                        {
                            // With no records no table is built and the grid keeps its old data
                            // source, but the finally block still restores the form.
                            if (m_gMaestraList.Count > 0)
                            {
                                // Amounts are typed double, the two flags bool, and everything
                                // else string. Each column name is also the field name a grid
                                // column binds to.
                                DataTable dtDataSHeet = new DataTable();

                                dtDataSHeet.Columns.Add("Origen", typeof(string));
                                dtDataSHeet.Columns.Add("ID", typeof(string));
                                dtDataSHeet.Columns.Add("RFCReceptor", typeof(string));
                                dtDataSHeet.Columns.Add("RazonSocialReceptor", typeof(string));
                                dtDataSHeet.Columns.Add("RFCEmisor", typeof(string));
                                dtDataSHeet.Columns.Add("RazonSocialEmisor", typeof(string));
                                dtDataSHeet.Columns.Add("FechaFacturacion", typeof(string));
                                dtDataSHeet.Columns.Add("FechaTimbrado", typeof(string));
                                dtDataSHeet.Columns.Add("UUID", typeof(string));
                                dtDataSHeet.Columns.Add("Serie", typeof(string));
                                dtDataSHeet.Columns.Add("Folio", typeof(string));
                                dtDataSHeet.Columns.Add("TipoComprobante", typeof(string));
                                dtDataSHeet.Columns.Add("Subtotal", typeof(double));
                                dtDataSHeet.Columns.Add("Descuento", typeof(double));
                                dtDataSHeet.Columns.Add("ImporteBase", typeof(double));
                                dtDataSHeet.Columns.Add("TotalImpuestosTrasladados", typeof(double));
                                dtDataSHeet.Columns.Add("TotalImpuestosRetenidos", typeof(double));
                                dtDataSHeet.Columns.Add("Total", typeof(double));
                                dtDataSHeet.Columns.Add("Moneda", typeof(string));
                                dtDataSHeet.Columns.Add("TipoCambio", typeof(string));
                                dtDataSHeet.Columns.Add("EstatusSAT", typeof(string));
                                dtDataSHeet.Columns.Add("FechaIniSAT", typeof(string));
                                dtDataSHeet.Columns.Add("FechaUltSAT", typeof(string));
                                dtDataSHeet.Columns.Add("MetodoDePago", typeof(string));
                                dtDataSHeet.Columns.Add("FormaDePago", typeof(string));
                                dtDataSHeet.Columns.Add("CondicionesDePago", typeof(string));
                                dtDataSHeet.Columns.Add("VersionCFDI", typeof(string));
                                dtDataSHeet.Columns.Add("IsValid", typeof(bool));
                                dtDataSHeet.Columns.Add("Cancelado", typeof(bool));
                                dtDataSHeet.Columns.Add("PeriodicidadPago", typeof(string));
                                dtDataSHeet.Columns.Add("TipoNomina", typeof(string));
                                foreach (var item in m_gMaestraList)
                                {
                                    DataRow dr = dtDataSHeet.NewRow();
                                    // If any assignment throws, such as a tax total in the XML
                                    // that is not a number, the row is marked as not valid. It is
                                    // still added with the fields set before the failure.
                                    try
                                    {
                                        dr["Origen"] = item.Origen;
                                        dr["ID"] = item.ID;
                                        dr["RFCReceptor"] = item.RFCReceptor;
                                        dr["RazonSocialReceptor"] = item.RazonSocialReceptor;
                                        dr["RFCEmisor"] = item.RFCEmisor;
                                        dr["RazonSocialEmisor"] = item.RazonSocialEmisor;
                                        dr["FechaFacturacion"] = item.FechaFacturacion;
                                        dr["FechaTimbrado"] = item.FechaTimbrado;
                                        dr["UUID"] = item.uuid;
                                        dr["Serie"] = item.Serie;
                                        dr["Folio"] = item.Folio;
                                        dr["TipoComprobante"] = item.TipoComprobante;
                                        dr["Subtotal"] = item.Subtotal;
                                        dr["Descuento"] = item.Descuento;
                                        // Derived rather than stored: for example, a Subtotal of
                                        // 1000 and a Descuento of 150 give an ImporteBase of 850.
                                        dr["ImporteBase"] = item.Subtotal - item.Descuento;
                                        dr["TotalImpuestosTrasladados"] = (!string.IsNullOrWhiteSpace(getvalue(item.XML, "TotalImpuestosTrasladados="))) ? Convert.ToDouble(getvalue(item.XML, "TotalImpuestosTrasladados=")) : 0;
                                        dr["TotalImpuestosRetenidos"] = (!string.IsNullOrWhiteSpace(getvalue(item.XML, "TotalImpuestosRetenidos="))) ? Convert.ToDouble(getvalue(item.XML, "TotalImpuestosRetenidos=")) : 0;
                                        dr["Total"] = item.Total;
                                        dr["Moneda"] = item.Moneda;
                                        dr["TipoCambio"] = item.TipoDeCambio;
                                        // A stored status is kept as it is. A blank one falls back
                                        // to the Cancelado flag: blank with Cancelado true gives
                                        // "CANCELADO", and blank with false gives "VIGENTE".
                                        dr["EstatusSAT"] = string.IsNullOrWhiteSpace(item.EstatusSAT) ? item.Cancelado ? "CANCELADO" : "VIGENTE" : item.EstatusSAT;
                                        dr["FechaIniSAT"] = item.FechaIniSAT;
                                        dr["FechaUltSAT"] = item.FechaUltSAT;
                                        // Version "3.3" reads the MetodoPago= and FormaPago=
                                        // prefixes. Any other VersionCFDI value, null included,
                                        // reads MetodoDePago= and FormaDePago=.
                                        dr["MetodoDePago"] = item.VersionCFDI == "3.3" ? getvalue(item.XML, "MetodoPago=") : getvalue(item.XML, "MetodoDePago=");
                                        dr["FormaDePago"] = item.VersionCFDI == "3.3" ? getvalue(item.XML, "FormaPago=") : getvalue(item.XML, "FormaDePago=");
                                        dr["CondicionesDePago"] = getvalue(item.XML, "CondicionesDePago=");
                                        dr["VersionCFDI"] = item.VersionCFDI;
                                        dr["IsValid"] = item.IsValid;
                                        dr["Cancelado"] = item.Cancelado;
                                        dr["PeriodicidadPago"] = item.PeriodicidadPago;
                                        dr["TipoNomina"] = item.TipoNomina;
                                    }
                                    catch (Exception)
                                    {
                                        dr["IsValid"] = false;
                                    }
                                    dtDataSHeet.Rows.Add(dr);
                                }
                                // Tax columns are only added or reordered when the last TAXAS
                                // result has rows.
                                if (TAXAS.Rows.Count > 0)
                                {
                                    DataTable dtGroupByIMP = new DataTable();
                                    CLS_gMaestraBAL objGmaestraBaL = new CLS_gMaestraBAL();
                                    System.Data.DataTable dtunido = TAXAS;
                                    if (dtunido != null && dtunido.Rows.Count > 0)
                                    {
                                        // ToTable with distinct set to true keeps one row per IMP
                                        // value. For example, tax rows with IMP values A, A and B
                                        // give two rows, A and B, and so two columns.
                                        DataTable dGroupByIMP = dtunido.DefaultView.ToTable(true, new string[] { "IMP" });
                                        if (dGroupByIMP != null)
                                            dtGroupByIMP.Merge(dGroupByIMP);
                                        // The full TAXAS rows are merged into dtFacturasImpuestos
                                        // here, not assigned, so rows add to whatever that table
                                        // already holds.
                                        dtFacturasImpuestos.Merge(dtunido);
                                    }
                                    if (dtGroupByIMP != null && dtGroupByIMP.Rows.Count > 0)
                                    {
                                        foreach (DataRow dr in dtGroupByIMP.Rows)
                                        {
                                            string newColumnName = dr["IMP"].ToString();
                                            int indice = 0;
                                            // The reverse walk finds the last column bound to this
                                            // tax name. That column is removed before a fresh one
                                            // is added, so a repeated FINISHED does not stack
                                            // duplicates; an index of 0 is treated as not found.
                                            foreach (var item in ImportGrid1View.Columns.Reverse<DevExpress.XtraGrid.Columns.GridColumn>())
                                            {
                                                if (newColumnName == item.FieldName)
                                                {
                                                    indice = item.AbsoluteIndex;
                                                    break;
                                                }
                                            }

                                            if (indice != 0)
                                            {
                                                ImportGrid1View.Columns.RemoveAt(indice);
                                            }
                                            // Each new column is unbound and decimal, with its
                                            // values supplied through CustomUnboundColumnData. It
                                            // shows as currency with two decimals and carries a
                                            // sum summary.
                                            DevExpress.XtraGrid.Columns.GridColumn col = ImportGrid1View.Columns.AddField(newColumnName);
                                            col.Name = newColumnName;
                                            col.Caption = newColumnName;
                                            col.Visible = true;
                                            col.FieldName = newColumnName;
                                            col.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                                            col.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                                            col.DisplayFormat.FormatString = "c2";
                                            col.SummaryItem.FieldName = col.FieldName;
                                            col.SummaryItem.DisplayFormat = "{0:C}";
                                            col.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;

                                            // Removing the handler before adding it keeps exactly
                                            // one subscription, even though this runs once per tax
                                            // on every FINISHED.
                                            ImportGrid1View.CustomUnboundColumnData -= ImportGrid1View_CustomUnboundColumnData;
                                            ImportGrid1View.CustomUnboundColumnData += ImportGrid1View_CustomUnboundColumnData;

                                            // columnasNuevas records the field name of each tax
                                            // column added, appending on every pass.
                                            columnasNuevas.Add(col.FieldName);
                                        }

                                    }
                                    // Reordering only runs when the view has at least 40 columns,
                                    // since Count - 1 >= 39.
                                    if (ImportGrid1View.Columns.Count - 1 >= 39)
                                    {
                                        int visible = 0, visible2 = 0;
                                        int visibleindex;
                                        // ImporteBase's position is read once. Each "+IVA" or
                                        // "+IEPS" column then takes the next slot in collection
                                        // order: with ImporteBase at 14, the first goes to 15 and
                                        // the second to 16. A name holding both tokens advances
                                        // the counter twice.
                                        visibleindex = ImportGrid1View.Columns["ImporteBase"].VisibleIndex;
                                        foreach (DevExpress.XtraGrid.Columns.GridColumn item in ImportGrid1View.Columns)
                                        {
                                            if (item.FieldName.Contains("+IVA") || item.FieldName.Contains("+IEPS"))
                                            {
                                                if (item.FieldName.Contains("+IVA"))
                                                {
                                                    visible = visible + 1;
                                                    ImportGrid1View.Columns[item.FieldName].VisibleIndex = visibleindex + visible;
                                                }
                                                if (item.FieldName.Contains("+IEPS"))
                                                {
                                                    visible = visible + 1;
                                                    ImportGrid1View.Columns[item.FieldName].VisibleIndex = visibleindex + visible;
                                                }
                                            }
                                            else if (item.FieldName.Contains("-IVA") || item.FieldName.Contains("-ISR"))
                                            {
                                                // Withheld-tax columns use their own base index, so
                                                // "+IVA" and "+IEPS" columns stay relative to
                                                // ImporteBase.
                                                int visibleindex2 = ImportGrid1View.Columns["TotalImpuestosTrasladados"].VisibleIndex;
                                                // Uses the same numbering with its own counter: with
                                                // TotalImpuestosTrasladados at 17, the first
                                                // withheld column goes to 18 and the next to 19.
                                                if (item.FieldName.Contains("-IVA"))
                                                {
                                                    visible2 = visible2 + 1;
                                                    ImportGrid1View.Columns[item.FieldName].VisibleIndex = visibleindex2 + visible2;
                                                }
                                                if (item.FieldName.Contains("-ISR"))
                                                {
                                                    visible2 = visible2 + 1;
                                                    ImportGrid1View.Columns[item.FieldName].VisibleIndex = visibleindex2 + visible2;

                                                }
                                            }
                                        }
                                    }
                                }
                                // The grid is rebound only after the tax columns are in place.
                                if (dtDataSHeet != null && dtDataSHeet.Rows.Count > 0)
                                {
                                    ImportGrid2Control1.DataSource = dtDataSHeet;
                                }
                                else
                                {
                                    ImportGrid2Control1.DataSource = null;
                                }

                            }

                        }
                        catch (Exception ex)
                        {
                            // The finally block runs before the outer handler shows this message,
                            // so the form is restored even on failure. The user sees
                            // "Callback_GralCallBack: FINISHED: " followed by the original text.
                            throw new Exception("FINISHED: " + ex.Message);
                        }
                        finally
                        {
                            ControlsEnable();
                            // bEnableEvents is set back to true only by FINISHED and NULLDATA, not
                            // by ERROR.
                            bEnableEvents = true;
                            SetProgramMessage(string.Empty);
                            LoadingSplash.Hide();
                        }
                        break;
                    // No data came back. The form gets the same restore as FINISHED's finally
                    // block, and the grid is left as it was.
                    case "NULLDATA":
                        ControlsEnable();
                        bEnableEvents = true;
                        SetProgramMessage(string.Empty);
                        LoadingSplash.Hide();
                        break;
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("Callback_GralCallBack: " + ex.Message, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Exports every page of every business to FileName. The date and filter arguments go into
        /// both stored procedure calls of each page; blank filters are sent as SQL null.
        /// </summary>
        private void DataExcel(string fechainicial, string fechafinal, string Origen, string RfcEmisor, string RFCReceptor, string FolioFiscal)
        {
            try
            {

                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "MESSAGE",
                    MssgGral = "Espere un momento",
                    MssgDet = "Exportando Archivo..."
                });
                DataXml_BAL ExportData = new DataXml_BAL();
                // Estado is true only for the very first GetData call of the whole export, across
                // all businesses, and false for every later call.
                bool Estado = true;
                if (ListBusinesses != null && ListBusinesses.Count > 0)
                {
                    foreach (var CLS_BussinessInf in ListBusinesses)
                    {
                        // The connection switch uses the business's IdProyecto converted to int,
                        // and runs before any of that business's pages.
                        CLS_Functions.ChangeConfig99Connection(Convert.ToInt32(CLS_BussinessInf.IdProyecto));
                        // Only the number of parts is used, not their text, and the loop skips the
                        // last part: a value that splits into four parts runs pages 0, 1 and 2.
                        string[] paginaslst = CLS_BussinessInf.NumPaginas.Split(',');
                        for (int i = 0; i < paginaslst.Length - 1; i++)
                        {
                            // Single quotes in every text argument are doubled before it is
                            // wrapped in quotes, so O'X becomes 'O''X'. Dates are always quoted,
                            // and i and NumPag are the last two arguments.
                            string queryimp = string.Format("EXEC [DBO].[USP_RPT_AUDITANET_GET_IMPUESTOSADECUADO_AXOPAGINADO]  '{0}', '{1}',{2},{3},{4},{5},{6},{7}",
                           fechainicial.ToString().Replace("'", "''"),
                           fechafinal.ToString().Replace("'", "''"),
                            string.IsNullOrWhiteSpace(Origen) ? "null" : "'" + Origen.Replace("'", "''") + "'",
                          string.IsNullOrWhiteSpace(RfcEmisor) ? "null" : "'" + RfcEmisor.Replace("'", "''") + "'",
                          string.IsNullOrWhiteSpace(RFCReceptor) ? "null" : "'" + RFCReceptor.Replace("'", "''") + "'",
                          string.IsNullOrWhiteSpace(FolioFiscal) ? "null" : "'" + FolioFiscal.Replace("'", "''") + "'", i, NumPag);
                            // TAXAS is replaced on every page and passed to GetData together with
                            // that page's query. After the export it holds the last page's result,
                            // which FINISHED reads if it runs afterwards.
                            TAXAS = SqlHelper.ExecuteDatatable(queryimp, CLS_BussinessInf.Conexion);

                            // Takes the same arguments as the tax query plus a trailing 1.
                            string query = string.Format("EXEC [DBO].[USP_RPT_AUDITANET_GET_COMPROBANTES_AXO_EXCEL]  '{0}', '{1}',{2},{3},{4},{5},{6},{7},1",
                          fechainicial.ToString().Replace("'", "''"),
                          fechafinal.ToString().Replace("'", "''"),
                            string.IsNullOrWhiteSpace(Origen) ? "null" : "'" + Origen.Replace("'", "''") + "'",
                         string.IsNullOrWhiteSpace(RfcEmisor) ? "null" : "'" + RfcEmisor.Replace("'", "''") + "'",
                         string.IsNullOrWhiteSpace(RFCReceptor) ? "null" : "'" + RFCReceptor.Replace("'", "''") + "'",
                         string.IsNullOrWhiteSpace(FolioFiscal) ? "null" : "'" + FolioFiscal.Replace("'", "''") + "'", i, NumPag);

                            ExportData.RowsPerSheet = NumPag;
                            ExportData.GetData(CLS_BussinessInf.Conexion, query, Estado, TAXAS, FileName);
                            // Cleared after the first page, so every later GetData call gets
                            // false.
                            Estado = false;
                        }

                    };



                }
                // AutoFilter and the file opening run even when ListBusinesses is null or empty.
                ExportData.AutoFilter(FileName);
                CLS_Excel.OpenExcelFile(FileName);
                // Returning inside the try still runs the finally block, which fires HIDEMESSAGE.
                return;


            }
            catch (Exception ex)
            {
                // The error text carries both the exception message and its stack trace.
                // HIDEMESSAGE still follows from the finally block.
                callback2.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("ExportExcel: {0}", ex.Message + Environment.NewLine + ex.StackTrace)
                });
                return;
            }
            finally
            {
                // Fires on both success and failure, so the steps always end with HIDEMESSAGE.
                callback2.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDEMESSAGE" });
            }
        }

        /// <summary>
        /// Handles export steps. ERROR only warns and leaves restoring the form to HIDEMESSAGE;
        /// step names not listed are ignored.
        /// </summary>
        private void Callback_GralCallBackExcel(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        System.Windows.Forms.MessageBox.Show(e.Response.MssgError, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                        break;
                    case "MESSAGE":
                        LoadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "HIDEMESSAGE":
                        // Forces a garbage collection, then re-enables controls, hides the splash,
                        // resizes columns and clears the program message.
                        GC.Collect();
                        ControlsEnable();
                        LoadingSplash.Hide();
                        resizeColumn();
                        SetProgramMessage(string.Empty);
                        break;
                }
            }
            catch (Exception ex)
            {

                System.Windows.Forms.MessageBox.Show(string.Format("Callback_GralCallBackexcel: {0}", ex.Message), "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            }

        }

        /// <summary>
        /// Shows a save dialog limited to .xlsx files. The dialog result is not read, so the caller
        /// gets FileName as the dialog left it, including when the user cancels.
        /// </summary>
        public string GetFileName()
        {
            System.Windows.Forms.SaveFileDialog sfd = new System.Windows.Forms.SaveFileDialog();
            sfd.DefaultExt = "xlsx";
            sfd.Filter = "Documentos de Excel(*.xlsx)|*.xlsx";
            sfd.RestoreDirectory = true;
            sfd.Title = "Indique el nombre del archivo a guardar.";
            DialogResult result = sfd.ShowDialog();
            return sfd.FileName;
        }

        #endregion
        /// <summary>
        /// Releases the components container when disposing, then defers to the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// ImportGrid2Control1 is bound to the table FINISHED builds, and ImportGrid1View is the
        /// view that gains and reorders the tax columns.
        /// </summary>
        internal DevExpress.XtraGrid.GridControl ImportGrid2Control1;
        internal DevExpress.XtraGrid.Views.Grid.GridView ImportGrid1View;
        /// <summary>
        /// These three labels are set only by UDATEPAG: the last page, the current page, and the
        /// first business's RazonSocial.
        /// </summary>
        private DevExpress.XtraEditors.LabelControl UltimaPaglabelControl;
        private DevExpress.XtraEditors.LabelControl PagActuallabelControl;
        private DevExpress.XtraEditors.LabelControl ProyectolabelControl;
    }
}
