/*
 * Gathers per-project status summaries and per-module counts, then shows them in a master-detail
 * grid and in one pivot grid per tab. With tipoconsulta "I" each loader reads the active rows of
 * EmpresasProyectosConfig.xml, queries each project's database and may bulk-insert the merged
 * result into a consolidated table. Otherwise ("S" for the general grid, any other value for the
 * modules) they read those consolidated tables. Loaders run on a thread handed to
 * CallBack.RunMethod and report steps through CallBack.FireEvent; CallBack_GralCallBack turns each
 * StepCustom into splash, binding, cursor and bEnableEvents changes.
 */
#region

using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraPivotGrid;
using DevExpress.XtraPrinting;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using Oracle.ManagedDataAccess.Client;
using System.Threading;
using System.Collections.Generic;
#endregion

namespace AuditaNET.Forms.Dalnolio
{
    public partial class xANC750010 : eBookGeneralRibbonForm
    {
        #region Constructor
        /// <summary>
        /// Builds the designer controls only; CallBack and LoadingSplash stay null until the Load
        /// handler runs, so nothing that fires steps may be called before Load.
        /// </summary>
        public xANC750010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Loaders report every step through FireEvent on this object, and the Load handler
        /// subscribes CallBack_GralCallBack to its GralCallBack event to act on those steps.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Splash shown by the SHOWLOADING, CargaEmpresa and CargaModulo steps and hidden by
        /// FINISHED and ERROR; it is constructed with this form in the Load handler.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        #region Security

        #endregion

        #region Cataloqs

        public bool valorChange;
        /// <summary>
        /// "I" queries each active project listed in the config file. "S" reads the consolidated
        /// tables, and the general grid loads only in these two modes. Module loaders treat any
        /// value other than "I", null included, like "S". The reload button forces "I".
        /// </summary>
        public string tipoconsulta { get; set; }
        /// <summary>
        /// Read only on FINISHAUTO: when true and tipoconsulta is "I", the form closes itself once
        /// LoadProjects has run every loader.
        /// </summary>
        public bool isAuto { get; set; }
        /// <summary>
        /// Summary rows for all projects. The general loader merges into it, OrderTablesResumen
        /// reorders its columns, and it becomes the parent table of RelacionProyecto. A DataTable
        /// can belong to only one DataSet, so the reload button swaps in a fresh table before
        /// loading again. The "S" path replaces it with the consolidated table.
        /// </summary>
        DataTable Estatus = new DataTable("Estatus");
        /// <summary>
        /// Name of the project being processed, written on the loader thread just before
        /// CargaEmpresa and read by the handler for the splash text. Only the general loader sets
        /// it, so module steps show the last project from that pass, or an empty string before any.
        /// </summary>
        string empresa = string.Empty;
        #endregion

        /// <summary>
        /// Creates the callback channel and splash, subscribes the step handler, then starts the
        /// first load. tipoconsulta and isAuto have to be set before the form loads, because the
        /// load reads them at once.
        /// </summary>
        private void xANC750010_Load(object sender, EventArgs e)
        {
            // The ribbon caption on the next line takes the type name after its last dot, so
            // AuditaNET.Forms.Dalnolio.xANC750010 is shown as xANC750010.
            Text = "Reporte Estatus de Proyectos";
            ((BarItem)(FormNameBarStaticItem)).Caption = GetType().ToString().Substring(GetType().ToString().LastIndexOf('.') + 1);
            CallBack = new CLS_BackgroundCallBack();
            LoadingSplash = new CTRL_LoadingSplash(this);

            // The subscription comes before RunMethod, so the first SHOWLOADING or CargaEmpresa
            // step from the load already has a handler.
            CallBack.GralCallBack += CallBack_GralCallBack;

            // LoadProjects is wrapped in a new Thread and handed to RunMethod; every visible
            // effect of the load comes back through FireEvent steps.
            CallBack.RunMethod(new Thread(() =>
            {
                LoadProjects();
            }));
        }

        /// <summary>
        /// Writes the main grid and each pivot grid to fixed .xlsx names under the Temp folder of
        /// the startup path. bEnableEvents blocks it while a load (after SHOWLOADING) or another
        /// export is running.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (!bEnableEvents)
                return;
            try
            {
                if (bEnableEvents)
                {
                    // Cleared first so that a second click during the export returns at the guard;
                    // the finally block restores it.
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    // FileName is only the folder prefix "<StartupPath>\Temp\". Each call appends
                    // its own file name, and the extension chosen there selects the export format.
                    string FileName = string.Format("{0}\\Temp\\", Application.StartupPath);
                    // The main grid goes through ExportToExceltoPdf. Every pivot goes through
                    // ExportToExcelPivot, which receives ProyectosGridView only to set print
                    // options on it.
                    if (ProyectosGridControl != null) { ExportToExceltoPdf(FileName + "EstatusProyectos.xlsx", ProyectosGridView, ProyectosGridControl, false); }
                    if (AuditanetGC != null) { ExportToExcelPivot(FileName + "AuditaNETEstatus.xlsx", ProyectosGridView, AuditanetGC, false); }
                    if (GuardataGC != null) { ExportToExcelPivot(FileName + "GuardataEstatus.xlsx", ProyectosGridView, GuardataGC, false); }
                    if (ProveedoresGC != null) { ExportToExcelPivot(FileName + "PagosProveedoresEstatus.xlsx", ProyectosGridView, ProveedoresGC, false); }
                    if (ClientesGC != null) { ExportToExcelPivot(FileName + "PagosClientesEstatus.xlsx", ProyectosGridView, ClientesGC, false); }
                    if (CancelanetGC != null) { ExportToExcelPivot(FileName + "CancelaNETEstatus.xlsx", ProyectosGridView, CancelanetGC, false); }
                    if (ContanetGC != null) { ExportToExcelPivot(FileName + "ContaNETEstatus.xlsx", ProyectosGridView, ContanetGC, false); }
                    if (ValidanetGC != null) { ExportToExcelPivot(FileName + "ValidaNETEstatus.xlsx", ProyectosGridView, ValidanetGC, false); }
                    if (InvertGC != null) { ExportToExcelPivot(FileName + "InvertEstatus.xlsx", ProyectosGridView, InvertGC, false); }
                    // Reached only if every export returned; the first exception skips the
                    // remaining files and goes to the catch.
                    MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExportarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                // Runs after success or failure, so the button and the cursor are always released.
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        /// <summary>
        /// Called by the grid for each cell it paints. For that row it re-checks all eleven status
        /// columns, but colors a cell only when it belongs to the column that produced a Medium or
        /// High result: yellow for Medium, red with white text for High.
        /// </summary>
        private void ProyectosGridView_RowCellStyle(object sender, RowCellStyleEventArgs e)
        {
            try
            {
                string[] columnasRevision = { "CORREO", "FIELVigencia", "CSDVigencia", "AUDITANET", "GUARDATA", "ARTICULO69", "ARTICULO69B", "CANCELANET", "CONTANET", "PagosErpProveedor", "PagosErpCliente" };
                string cell;
                DateTime fechaCelda;
                string estado = "Low";
                foreach (string column in columnasRevision)
                {
                    // Convert.ToString turns null and DBNull into an empty string, which the next
                    // test skips.
                    cell = Convert.ToString(ProyectosGridView.GetRowCellValue(e.RowHandle , column));
                    // Placeholder texts and blanks are never colored. Every column except CORREO
                    // must also parse as a date, so a GUARDATA cell holding free text is skipped,
                    // while any CORREO text goes on to RevisionEstado.
                    if (cell != "MODULO SIN USO" && cell.Trim() != "" && cell.Trim() != "SIN SELLO DIGITAL" && cell.Trim() != "CONFIGURADO"
                        && (column == "CORREO" || DateTime.TryParse(cell, out fechaCelda)))
                    {
                        // RevisionEstado returns "Medium", "High", an empty string, or null after
                        // an error. The last two match no case and leave the cell unstyled.
                        // Example: CSDVigencia 100 days ahead gives Medium, so that cell turns
                        // yellow.
                        estado = RevisionEstado(column,cell);
                        switch (estado)
                        {
                            case "Low":
                                break;
                            case "Medium":
                                {
                                    if (e.Column.FieldName == column)
                                    {
                                        e.Appearance.BackColor = Color.Yellow;
                                    }
                                    break;
                                }
                            case "High":
                                {
                                    if (e.Column.FieldName == column)
                                    {
                                        e.Appearance.BackColor = Color.Red;
                                        e.Appearance.ForeColor = Color.White;
                                    }
                                    break;
                                }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception while styling shows a message box from inside the paint event, once
                // per failing cell.
                MessageBox.Show(string.Format("ProyectosGridView_RowCellStyle: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Runs the general loader first, then the six module loaders in a fixed order, then fires
        /// FINISHAUTO. Each loader catches its own exceptions and reports ERROR, so a failure in
        /// one still lets the later ones run and FINISHAUTO fire. LoadInfoValidanet and
        /// LoadInfoInvert are not part of this sequence.
        /// </summary>
        public void LoadProjects()
        {
            LoadInfoGeneralProjects();
            LoadInfoAuditaNET();
            LoadInfoGuardata();
            LoadInfoProveedores();
            LoadInfoClientes();
            LoadInfoCancelanet();
            LoadInfoContanet();
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHAUTO" });
        }
        public void LoadInfoModulos()
        {

        }
        /// <summary>
        /// Builds the master-detail DataSet for the main grid. In "I" mode every Sucursal row with
        /// Active equal to 1 is queried through Resumen with its EbookDatabase and EstuderDatabase
        /// names. Each project that returns rows adds one DatosProyectos row holding its warning
        /// text and merges its rows into Estatus. With "S" and an existing consolidation, both
        /// tables come from ResumenConsolidado. Either way the result goes out as SHOWPROYECTOS
        /// followed by FINISHED.
        /// </summary>
        public void LoadInfoGeneralProjects()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            try
            {
                if (tipoconsulta == "I")
                {
                    // The config path is built from Environment.CurrentDirectory, which can differ
                    // from the Application.StartupPath used for the export folder.
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    // A missing or malformed file throws here and ends in the catch as an ERROR
                    // step, before any splash is shown.
                    m_ds.ReadXml(FileConfig);
                    DataSet dsproyectos = new DataSet();
                    // These four columns are filled by position below (0 to 3), so their order
                    // must match the assignments to dtr.
                    DataTable dtProy = dsproyectos.Tables.Add("DatosProyectos");
                    dtProy.Columns.Add("NOMBREBD");
                    dtProy.Columns.Add("CveProyecto");
                    dtProy.Columns.Add("Proyecto");
                    dtProy.Columns.Add("Mensajes");
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    // If the file has no Sucursal table, nothing more happens in this method and
                    // no SHOWPROYECTOS is sent.
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {
                            // Active is parsed as a 16-bit integer; an empty or non-numeric value
                            // throws and ends the whole loop through the catch.
                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {
                                // Set before firing CargaEmpresa so the handler's splash text
                                // names this project.
                                empresa = dr["Proyecto"].ToString();
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaEmpresa" });
                                dtTemp = new CLS_EstatusProyectos_BAL().Resumen(dr["EbookDatabase"].ToString(), dr["EstuderDatabase"].ToString());
                                // A project whose Resumen returns no rows adds neither a detail
                                // row nor summary rows.
                                if (dtTemp.Rows.Count >= 1)
                                {
                                    List<string> listMensaje = new List<string>();
                                    // The list always holds exactly one string, all warnings for
                                    // all rows of dtTemp joined together, and it is stored in the
                                    // Mensajes column. If VerificarErroresResumen throws, the loop
                                    // stops and the catch reports ERROR.
                                    listMensaje = VerificarErroresResumen(dtTemp);
                                    DataRow dtr = dtProy.NewRow();
                                    dtr[0] = dr["EbookDatabase"];
                                    dtr[1] = dr["CveProyecto"];
                                    dtr[2] = dr["Proyecto"];
                                    dtr[3] = listMensaje[0].ToString();
                                    dtProy.Rows.Add(dtr);
                                    // Merge appends the rows and adds any columns Estatus does not
                                    // have yet, so its schema is the union of what each project
                                    // returned.
                                    Estatus.Merge(dtTemp);
                                }
                            }
                        }
                        // Column order is fixed before the copies are inserted and before binding,
                        // so the grid and the consolidated table see the same layout.
                        OrderTablesResumen();
                        // When a consolidation store exists, copies of both tables are
                        // bulk-inserted into ESTATUSPROYECTOSGENERAL and PROYECTOSDETALLES, the
                        // names the "S" path later reads back.
                        if (consolidado())
                        {
                            CLS_EstatusProyectos_BAL bal = new CLS_EstatusProyectos_BAL();
                            DataTable dtEstatusCopy = Estatus.Copy();
                            DataTable dtDetalleProyectos = dsproyectos.Tables["DatosProyectos"].Copy();
                            bal.insertBulk(dtEstatusCopy, "ESTATUSPROYECTOSGENERAL");
                            bal.insertBulk(dtDetalleProyectos, "PROYECTOSDETALLES");
                        }
                        // The relation links Estatus.BD (parent) to DatosProyectos.NOMBREBD
                        // (child). By default Relations.Add creates a unique constraint on BD and
                        // a foreign key on NOMBREBD. Duplicate BD values, or a NOMBREBD with no
                        // matching BD, therefore throw here and end as ERROR.
                        dsproyectos.Tables.Add(Estatus);
                        dsproyectos.Relations.Add("RelacionProyecto", dsproyectos.Tables["Estatus"].Columns["BD"],
                            dsproyectos.Tables["DatosProyectos"].Columns["NOMBREBD"]);
                        // The handler binds this DataSet through ShowConciliacion, which fires its
                        // own FINISHED, so FINISHED arrives twice for this step.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWPROYECTOS", Obj = dsproyectos });
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                    }
                }
                else if (tipoconsulta == "S" && consolidado())
                {
                    CLS_EstatusProyectos_BAL bal = new CLS_EstatusProyectos_BAL();
                    DataSet dsProyectos = new DataSet();
                    // Replaces the shared Estatus, so a later OrderTablesResumen or reload works
                    // from the consolidated table.
                    Estatus = bal.ResumenConsolidado("ESTATUSPROYECTOSGENERAL");
                    dsProyectos.Tables.Add (Estatus);
                    // Renamed so that the lookups by "Estatus" and "DatosProyectos" in the
                    // relation below find the right tables.
                    dsProyectos.Tables[0].TableName = ("Estatus");
                    DataTable dtDetProyectos = bal.ResumenConsolidado("PROYECTOSDETALLES");
                    dsProyectos.Tables.Add(dtDetProyectos);
                    dsProyectos.Tables[1].TableName = ("DatosProyectos");
                    dsProyectos.Relations.Add("RelacionProyecto", dsProyectos.Tables["Estatus"].Columns["BD"],
                            dsProyectos.Tables["DatosProyectos"].Columns["NOMBREBD"]);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWPROYECTOS", Obj = dsProyectos });
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                }
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = Ex.Message
                });
            }
        }
        /// <summary>
        /// Creates a new business object on each call, so every loader queries existConsolidado
        /// again rather than reusing an earlier answer.
        /// </summary>
        public bool consolidado()
        {
            CLS_EstatusProyectos_BAL consolidado = new CLS_EstatusProyectos_BAL();
            return consolidado.existConsolidado();
        }
        /// <summary>
        /// Loads the AuditaNET pivot data. In "I" mode the ResumenAud result of every active
        /// project is merged into one table and, if a consolidation exists, bulk-inserted into
        /// AUDITANETESTATUS; in any other mode that table is read back. VerifyData then sends it to
        /// the pivot under the key "auditanet".
        /// </summary>
        public void LoadInfoAuditaNET()
        {
            CLS_EstatusProyectos_BAL estatusProyectos_BAL = new CLS_EstatusProyectos_BAL();
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");
            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            try
            {
                if (tipoconsulta == "I")
                {
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    m_ds.ReadXml(FileConfig);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {

                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {

                                // Fired once per active project. The handler shows the module name
                                // from MssgGral next to the empresa field, which this loader does
                                // not update.
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "AuditaNET" });
                                dtTemp = estatusProyectos_BAL.ResumenAud(dr["EbookDatabase"].ToString());
                                // The first merge into the empty dtModulos adopts the columns of
                                // dtTemp; later merges add any new columns.
                                dtModulos.Merge(dtTemp);
                            }
                        }
                        if (consolidado())
                        {
                            DataTable dtEstatusCopy = dtModulos.Copy();
                            // The table name written here is the one ResumenConsolidado reads in
                            // the else branch; the two strings must stay identical, as in each
                            // module loader below.
                            estatusProyectos_BAL.insertBulk(dtEstatusCopy, "AUDITANETESTATUS");
                        }
                    }
                }
                else
                {
                    dtModulos = estatusProyectos_BAL.ResumenConsolidado("AUDITANETESTATUS");
                }
                // Runs on both paths. An empty table sends nothing, so the pivot keeps whatever it
                // showed before.
                VerifyData(dtModulos, "auditanet");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception Ex)
            {
                // The handler hides the splash and shows the message. The cursor is not reset
                // here.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Same flow as the AuditaNET loader, using ResumenGuardata for each project and the
        /// GUARDATAESTATUS table for consolidation.
        /// </summary>
        public void LoadInfoGuardata()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            CLS_EstatusProyectos_BAL estatusProyectos_BAL = new CLS_EstatusProyectos_BAL();
            try
            {
                if (tipoconsulta == "I")
                {
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    m_ds.ReadXml(FileConfig);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {

                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {

                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "Guardata" });
                                dtTemp = estatusProyectos_BAL.ResumenGuardata(dr["EbookDatabase"].ToString());
                                dtModulos.Merge(dtTemp);
                            }
                        }
                        if (consolidado())
                        {
                            DataTable dtEstatusCopy = dtModulos.Copy();
                            estatusProyectos_BAL.insertBulk(dtEstatusCopy, "GUARDATAESTATUS");
                        }
                    }
                }
                else
                {
                    dtModulos = estatusProyectos_BAL.ResumenConsolidado("GUARDATAESTATUS");
                }
                // "guardata" must match the case in ShowModulos that binds GuardataGC; an unknown
                // key binds nothing.
                VerifyData(dtModulos, "guardata");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Same flow for supplier payments: ResumenProveedores for each project,
        /// PAGOSPROVEEDORESESTATUS for consolidation, key "erpprov" for ProveedoresGC.
        /// </summary>
        public void LoadInfoProveedores()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            CLS_EstatusProyectos_BAL estatusProyectos_BAL = new CLS_EstatusProyectos_BAL();
            try
            {
                if (tipoconsulta == "I")
                {
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    m_ds.ReadXml(FileConfig);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {

                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {

                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "ERP Proveedores" });
                                dtTemp = estatusProyectos_BAL.ResumenProveedores(dr["EbookDatabase"].ToString());
                                dtModulos.Merge(dtTemp);
                            }
                        }
                        if (consolidado())
                        {
                            DataTable dtEstatusCopy = dtModulos.Copy();
                            estatusProyectos_BAL.insertBulk(dtEstatusCopy, "PAGOSPROVEEDORESESTATUS");
                        }
                    }
                }
                else
                {
                    dtModulos = estatusProyectos_BAL.ResumenConsolidado("PAGOSPROVEEDORESESTATUS");
                }
                VerifyData(dtModulos, "erpprov");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Same flow for customer payments: ResumenClientes, PAGOSCLIENTESESTATUS, and key "erpcli"
        /// for ClientesGC.
        /// </summary>
        public void LoadInfoClientes()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            CLS_EstatusProyectos_BAL estatusProyectos_BAL = new CLS_EstatusProyectos_BAL();
            try
            {
                if (tipoconsulta == "I")
                {
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    m_ds.ReadXml(FileConfig);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {

                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {

                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "ERP Clientes" });
                                dtTemp = estatusProyectos_BAL.ResumenClientes(dr["EbookDatabase"].ToString());
                                dtModulos.Merge(dtTemp);
                            }
                        }
                        if (consolidado())
                        {
                            DataTable dtEstatusCopy = dtModulos.Copy();
                            estatusProyectos_BAL.insertBulk(dtEstatusCopy, "PAGOSCLIENTESESTATUS");
                        }
                    }
                }
                else
                {
                    dtModulos = estatusProyectos_BAL.ResumenConsolidado("PAGOSCLIENTESESTATUS");
                }
                VerifyData(dtModulos, "erpcli");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Same flow using ResumenCanc, CANCELANETESTATUS and key "cancelanet" for CancelanetGC.
        /// </summary>
        public void LoadInfoCancelanet()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            CLS_EstatusProyectos_BAL estatusProyectos_BAL = new CLS_EstatusProyectos_BAL();
            try
            {
                if (tipoconsulta == "I")
                {
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    m_ds.ReadXml(FileConfig);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {

                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {

                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "Cancelanet" });
                                dtTemp = estatusProyectos_BAL.ResumenCanc(dr["EbookDatabase"].ToString());
                                dtModulos.Merge(dtTemp);
                            }
                        }
                        if (consolidado())
                        {
                            DataTable dtEstatusCopy = dtModulos.Copy();
                            estatusProyectos_BAL.insertBulk(dtEstatusCopy, "CANCELANETESTATUS");
                        }
                    }
                }
                else
                {
                    dtModulos = estatusProyectos_BAL.ResumenConsolidado("CANCELANETESTATUS");
                }
                VerifyData(dtModulos, "cancelanet");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Same flow using ResumenPolizas, CONTANETESTATUS and key "contanet" for ContanetGC.
        /// </summary>
        public void LoadInfoContanet()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            CLS_EstatusProyectos_BAL estatusProyectos_BAL = new CLS_EstatusProyectos_BAL();
            try
            {
                if (tipoconsulta == "I")
                {
                    FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                    m_ds = new DataSet();
                    m_ds.ReadXml(FileConfig);
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                    if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                    {
                        DataTable dtTemp = new DataTable();
                        foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                        {

                            if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                            {

                                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "Contanet" });
                                dtTemp = estatusProyectos_BAL.ResumenPolizas(dr["EbookDatabase"].ToString());
                                dtModulos.Merge(dtTemp);
                            }
                        }
                        if (consolidado())
                        {
                            DataTable dtEstatusCopy = dtModulos.Copy();
                            estatusProyectos_BAL.insertBulk(dtEstatusCopy, "CONTANETESTATUS");
                        }
                    }
                }
                else
                {
                    dtModulos = estatusProyectos_BAL.ResumenConsolidado("CONTANETESTATUS");
                }
                VerifyData(dtModulos, "contanet");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Not called by LoadProjects. It always reads the config file, whatever tipoconsulta
        /// holds, and merges ResumenAud for each active project into dtTempFinal, with no
        /// consolidation insert or read. FINISHED is sent only when the file has a Sucursal table.
        /// </summary>
        public void LoadInfoValidanet()
        {
            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            try
            {
                FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                m_ds = new DataSet();
                m_ds.ReadXml(FileConfig);
                DataTable dtTempFinal = new DataTable();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                {
                    DataTable dtTemp = new DataTable();
                    foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                    {

                        if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                        {

                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "ValidaNET" });
                            dtTemp = new CLS_EstatusProyectos_BAL().ResumenAud(dr["EbookDatabase"].ToString());
                            dtTempFinal.Merge(dtTemp);
                        }
                    }
                    VerifyData(dtModulos, "validanet");
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                }
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Same shape as LoadInfoValidanet, with the "Invert XML" splash text and key "invert"; it
        /// is also not called by LoadProjects.
        /// </summary>
        public void LoadInfoInvert()
        {

            DataTable dtProyectos = new DataTable();
            DataTable dtDatosProyectos = new DataTable();
            DataTable dtEstatus = new DataTable("Estatus");

            DataSet m_ds;
            string FileConfig = string.Empty;
            DataTable dtModulos = new DataTable();
            try
            {
                FileConfig = string.Format("{0}\\EmpresasProyectosConfig.xml", Environment.CurrentDirectory);
                m_ds = new DataSet();
                m_ds.ReadXml(FileConfig);
                DataTable dtTempFinal = new DataTable();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                if (m_ds != null && m_ds.Tables.Count > 0 && m_ds.Tables.Contains("Sucursal"))
                {
                    DataTable dtTemp = new DataTable();
                    foreach (DataRow dr in m_ds.Tables["Sucursal"].Rows)
                    {
                        if (Convert.ToInt16(dr["Active"].ToString()) == 1)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaModulo", MssgGral = "Invert XML" });
                            dtTemp = new CLS_EstatusProyectos_BAL().ResumenAud(dr["EbookDatabase"].ToString());
                            dtTempFinal.Merge(dtTemp);
                        }
                    }
                    VerifyData(dtModulos, "invert");
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                }
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
        }
        /// <summary>
        /// Classifies one status cell as "Medium", "High" or an empty string. For FIELVigencia and
        /// CSDVigencia it uses days until the date: between 90 and 120 (both exclusive) is Medium,
        /// under 90 (expired included) is High. Other modules use days since the date: at least 2
        /// and under 5 is Medium, over 5 is High. Examples: a CSD expiring in 30 days is High, and
        /// a GUARDATA date 3 days back is Medium. Exactly 90 or exactly 5 days gives an empty
        /// string.
        /// </summary>
        private string RevisionEstado(string modulo, string fecha)
        {
            try
            {
                string estatus = string.Empty;
                // DateTime.Today is midnight, so a parsed date that carries a time gives
                // fractional days: a date four days back at 18:00 is 3.25 days old and counts as
                // Medium.
                DateTime vencimiento = DateTime.Today;
                // Only this exact CORREO text is flagged; every other value goes on to the date
                // branches.
                if (modulo == "CORREO" && fecha == "SIN CONFIGURAR")
                {
                    estatus = "Medium";
                }
                else
                {
                    if (modulo == "FIELVigencia" || modulo == "CSDVigencia")
                    {
                        DateTime FechadeModulo = Convert.ToDateTime(fecha);
                        if ((FechadeModulo - vencimiento).TotalDays < 120 && (FechadeModulo - vencimiento).TotalDays > 90)
                        {
                            estatus = "Medium";
                        }

                        else if ((FechadeModulo - vencimiento).TotalDays < 90)
                        {
                            estatus = "High";
                        }
                    }
                    else
                    {
                        DateTime FechadeModulo = Convert.ToDateTime(fecha);
                        if ((vencimiento - FechadeModulo).TotalDays >= 2 && (vencimiento - FechadeModulo).TotalDays < 5)
                        {
                            estatus = "Medium";
                        }

                        else if ((vencimiento - FechadeModulo).TotalDays > 5)
                        {
                            estatus = "High";
                        }
                    }

                }
                return estatus;

            }
            catch (Exception ex)
            {
                // On a parse error the message names the module and null is returned, which the
                // caller treats like no status.
                MessageBox.Show(string.Format("RevisionEstado: {0} - Modulo:{1}", ex.Message,modulo));
            }
            return null;
        }
        /// <summary>
        /// Fires CLEAR so the main grid drops its old data source, then reruns every loader on the
        /// calling thread, which is the thread started by the reload button.
        /// </summary>
        public void ClearAndLoad()
        {
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLEAR" });
            LoadProjects();
        }
        /// <summary>
        /// Packs the table at index 0 and the module key at index 1, the positions the SHOWMODULOS
        /// handler reads. A null or empty table sends nothing.
        /// </summary>
        public void VerifyData(DataTable dt, string Modulo)
        {
            if (dt != null && dt.Rows.Count > 0)
            {
                List<object> obj = new List<object>();
                obj.Add(dt);
                obj.Add(Modulo);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWMODULOS", ObjList = obj });
            }
        }
        #region GridControlEvents

        /// <summary>
        /// Binds the parent table of RelacionProyecto, the Estatus table, to the main grid; through
        /// the relation the grid can show the DatosProyectos rows as detail rows. FINISHED is fired
        /// from finally, even when binding fails.
        /// </summary>
        private void ShowConciliacion(DataSet ds)
        {
            try
            {
                ProyectosGridControl.DataSource = ds.Relations["RelacionProyecto"].ParentTable;
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }
        /// <summary>
        /// Maps the module key to its pivot grid and makes the table its data source; an
        /// unrecognised key changes nothing. FINISHED always follows from the finally block.
        /// </summary>
        private void ShowModulos(DataTable dt, string modulo)
        {
            try
            {
                switch (modulo)
                {
                    case "auditanet":
                        {
                            AuditanetGC.DataSource = dt;

                            break;
                        }

                    case "guardata":
                        {
                            GuardataGC.DataSource = dt;

                            break;
                        }

                    case "erpprov":
                        {

                            ProveedoresGC.DataSource = dt;
                            break;
                        }

                    case "erpcli":
                        {
                            ClientesGC.DataSource = dt;
                            break;
                        }
                    case "contanet":
                        {
                            ContanetGC.DataSource = dt;
                            break;
                        }
                    case "cancelanet":
                        {
                            CancelanetGC.DataSource = dt;
                            break;
                        }
                    case "invert":
                        {
                            InvertGC.DataSource = dt;
                            break;
                        }
                    case "validanet":
                        {
                            ValidanetGC.DataSource = dt;
                            break;
                        }

                }
            }
            catch (Exception Ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("MostrarFormulario: {0}", Ex.Message)
                });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Moves each known column to a fixed position when present, BD to 0 through
        /// PagosErpCliente to 13. The moves go in ascending order, so earlier placements are not
        /// disturbed. A missing column shifts the rest: without RFC, RAZONSOCIAL still goes to 2
        /// and some other column sits at 1. A target past the column count makes SetOrdinal throw,
        /// and the message is rethrown with this method's name.
        /// </summary>
        public void OrderTablesResumen()
        {
            try
            {
                if (Estatus.Columns.Contains("BD"))
                {
                    Estatus.Columns["BD"].SetOrdinal(0);
                }
                if (Estatus.Columns.Contains("RFC"))
                {
                    Estatus.Columns["RFC"].SetOrdinal(1);
                }
                if (Estatus.Columns.Contains("RAZONSOCIAL"))
                {
                    Estatus.Columns["RAZONSOCIAL"].SetOrdinal(2);
                }
                if (Estatus.Columns.Contains("CORREO"))
                {
                    Estatus.Columns["CORREO"].SetOrdinal(3);
                }
                if (Estatus.Columns.Contains("FIELVigencia"))
                {
                    Estatus.Columns["FIELVigencia"].SetOrdinal(4);
                }
                if (Estatus.Columns.Contains("CSDVigencia"))
                {
                    Estatus.Columns["CSDVigencia"].SetOrdinal(5);
                }
                if (Estatus.Columns.Contains("AUDITANET"))
                {
                    Estatus.Columns["AUDITANET"].SetOrdinal(6);
                }
                if (Estatus.Columns.Contains("GUARDATA"))
                {
                    Estatus.Columns["GUARDATA"].SetOrdinal(7);
                }
                if (Estatus.Columns.Contains("ARTICULO69"))
                {
                    Estatus.Columns["ARTICULO69"].SetOrdinal(8);
                }
                if (Estatus.Columns.Contains("ARTICULO69B"))
                {
                    Estatus.Columns["ARTICULO69B"].SetOrdinal(9);
                }
                if (Estatus.Columns.Contains("CANCELANET"))
                {
                    Estatus.Columns["CANCELANET"].SetOrdinal(10);
                }
                if (Estatus.Columns.Contains("CONTANET"))
                {
                    Estatus.Columns["CONTANET"].SetOrdinal(11);
                }
                if (Estatus.Columns.Contains("PagosErpProveedor"))
                {
                    Estatus.Columns["PagosErpProveedor"].SetOrdinal(12);
                }
                if (Estatus.Columns.Contains("PagosErpCliente"))
                {
                    Estatus.Columns["PagosErpCliente"].SetOrdinal(13);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("OrderTablesResumen: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds one warning string over all rows of dt and returns it as the single element of a
        /// list; an empty table gives a list holding an empty string. FIEL and CSD dates use days
        /// until expiry: 90 to 120 exclusive, 0 to 90 exclusive, and below 0 each add their own
        /// text. Other columns use days since the date: AUDITANET 2 to under 5 or at least 5,
        /// GUARDATA at least 10, the payment, CANCELANET and CONTANET columns at least 5.
        /// </summary>
        public List<string> VerificarErroresResumen(DataTable dt)
        {
            try
            {
                string resultado = string.Empty;
                DateTime Vfiel;
                DateTime VCSD;
                DateTime Ultimafecha;
                DateTime Vencimiento = DateTime.Today;
                List<string> listError = new List<string>();
                foreach (DataRow dr in dt.Rows)
                {
                    // RFC, RAZONSOCIAL, FIELVigencia, CSDVigencia, AUDITANET, GUARDATA and both
                    // payment columns are read without a Columns check, so a table missing any of
                    // them throws. CANCELANET and CONTANET are checked first.
                    if (dr["RFC"].ToString() == "")
                    {
                        resultado += " No esta definido el RFC en la configuracion; ";
                    }
                    if (dr["RAZONSOCIAL"].ToString() == "")
                    {
                        resultado += " No esta definido la Razon Social en la configuracion; ";
                    }
                    if (dr["FIELVigencia"].ToString() != "" && dr["FIELVigencia"].ToString() != "SIN FIEL")
                    {
                        // A non-date value other than the "SIN FIEL" marker throws
                        // FormatException, which the catch rethrows with the method name, stopping
                        // the caller's project loop.
                        Vfiel = Convert.ToDateTime(dr["FIELVigencia"].ToString());
                        if ((Vfiel - Vencimiento).TotalDays < 120 && (Vfiel - Vencimiento).TotalDays > 90)
                        {
                            resultado += " Se aproxima la fecha de expiracion de la FIEL (Menor a 120 días); ";
                        }
                        else if ((Vfiel - Vencimiento).TotalDays < 90 && (Vfiel - Vencimiento).TotalDays > 0)
                        {
                            resultado += " Se aproxima la fecha de expiracion de la FIEL (Menor a 90 días); ";
                        }
                        else if ((Vfiel - Vencimiento).TotalDays < 0)
                        {
                            resultado += " FIEL Expirada ";
                        }
                    }
                    if (dr["CSDVigencia"].ToString() != "" && dr["CSDVigencia"].ToString() != "SIN SELLO DIGITAL")
                    {
                        VCSD = Convert.ToDateTime(dr["CSDVigencia"].ToString());
                        if ((VCSD - Vencimiento).TotalDays < 120 && (VCSD - Vencimiento).TotalDays > 90)
                        {
                            resultado += " Se aproxima la fecha de expiracion de la FIEL (Menor a 120 días); ";
                        }
                        else if ((VCSD - Vencimiento).TotalDays < 90 && (VCSD - Vencimiento).TotalDays > 0)
                        {
                            resultado += " Se aproxima la fecha de expiracion de la FIEL (Menor a 90 días); ";
                        }
                        else if ((VCSD - Vencimiento).TotalDays < 0)
                        {
                            resultado += " FIEL Expirada ";
                        }
                    }
                    if (dr["AUDITANET"].ToString() != "" && dr["AUDITANET"].ToString() != "MODULO SIN USO")
                    {
                        Ultimafecha = Convert.ToDateTime(dr["AUDITANET"].ToString());

                        // Example: a last download three days ago gives 3 and matches the first
                        // branch; six days ago matches the second. The limit here is at least 5,
                        // while RevisionEstado colors only above 5.
                        if ((Vencimiento - Ultimafecha).TotalDays >= 2 && (Vencimiento - Ultimafecha).TotalDays < 5)
                        {
                            resultado += " Hay comprobantes sin descargar entre 2 a 4 dias; ";
                        }
                        else if ((Vencimiento - Ultimafecha).TotalDays >= 5)
                        {
                            resultado += " Hay comprobantes sin descargar mas de 5 dias; ";
                        }
                    }
                    if (dr["GUARDATA"].ToString() != "" && dr["GUARDATA"].ToString() != "MODULO SIN USO")
                    {
                        Ultimafecha = Convert.ToDateTime(dr["GUARDATA"].ToString());

                        // Example: a GUARDATA date 12 days back adds the warning; 9 days back adds
                        // nothing.
                        if ((Vencimiento - Ultimafecha).TotalDays >= 10)
                        {
                            resultado += " La boveda Fiscal no esta al 100% hace mas de 10 días (Falta Guardata); ";
                        }
                    }
                    if (dr["PagosErpProveedor"].ToString() != "" && dr["PagosErpProveedor"].ToString() != "MODULO SIN USO")
                    {
                        Ultimafecha = Convert.ToDateTime(dr["PagosErpProveedor"].ToString());

                        if ((Vencimiento - Ultimafecha).TotalDays >= 5)
                        {
                            resultado += " No se ha subido informacion del layout desde hace mas de 5 días (Proveedores); ";
                        }
                    }
                    if (dr["PagosErpCliente"].ToString() != "" && dr["PagosErpCliente"].ToString() != "MODULO SIN USO")
                    {
                        Ultimafecha = Convert.ToDateTime(dr["PagosErpCliente"].ToString());

                        if ((Vencimiento - Ultimafecha).TotalDays >= 5)
                        {
                            resultado += " No se ha subido informacion del layout desde hace mas de 5 días (Clientes); ";
                        }
                    }
                    if (dt.Columns.Contains("CANCELANET") && dr["CANCELANET"].ToString() != "" && dr["CANCELANET"].ToString() != "MODULO SIN USO")
                    {
                        Ultimafecha = Convert.ToDateTime(dr["CANCELANET"].ToString());

                        if ((Vencimiento - Ultimafecha).TotalDays >= 5)
                        {
                            resultado += " No se ha recibido solicitudes desde hace mas de 5 dias; ";
                        }
                    }
                    if (dt.Columns.Contains("CONTANET") && dr["CONTANET"].ToString().Trim() != "" && dr["CONTANET"].ToString() != "MODULO SIN USO")
                    {
                        Ultimafecha = Convert.ToDateTime(dr["CONTANET"].ToString());

                        if ((Vencimiento - Ultimafecha).TotalDays >= 5)
                        {
                            resultado += " No se ha subido informacion del layout desde hace mas de 5 días (Polizas); ";
                        }
                    }

                }
                // One element only, however many rows were checked; the caller reads index 0.
                listError.Add(resultado);
                return listError;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("VerificarErroresResumen: {0}", ex.Message));
            }


        }
        /// <summary>
        /// Sets print options on the grid view, fits its columns, then exports the grid control in
        /// the format the file extension selects: .xls, .xlsx or .pdf. Any other extension writes
        /// nothing. The options set here stay on the view after the export.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, GridView DataView, GridControl GridC, bool AutoSize)
        {
            string extension = (new FileInfo(FileName)).Extension;
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = true;
            DataView.OptionsPrint.PrintDetails = true;
            DataView.OptionsPrint.PrintPreview = true;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            DataView.BestFitColumns();
            // The constructor sets Text mode, but the next lines switch to Value mode and a
            // single-file export; these options are used for .xlsx only.
            XlsxExportOptions _XlsxExportOptions = new XlsxExportOptions(TextExportMode.Text);
            _XlsxExportOptions.ExportMode = XlsxExportMode.SingleFile;
            _XlsxExportOptions.TextExportMode = TextExportMode.Value;
            switch (extension)
            {
                case ".xls":
                    {
                        GridC.ExportToXls(FileName);
                        break;
                    }
                case ".xlsx":
                    {
                        GridC.ExportToXlsx(FileName, _XlsxExportOptions);
                        break;
                    }
                case ".pdf":
                    {
                        GridC.ExportToPdf(FileName);
                        break;
                    }
            }
        }

        /// <summary>
        /// Same sequence for a pivot grid: the print options and column fitting go to the GridView
        /// passed in, while the file is written from the pivot control.
        /// </summary>
        private void ExportToExcelPivot(string FileName, GridView DataView, PivotGridControl GridC, bool AutoSize)
        {
            string extension = (new FileInfo(FileName)).Extension;
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = true;
            DataView.OptionsPrint.PrintDetails = true;
            DataView.OptionsPrint.PrintPreview = true;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            DataView.BestFitColumns();
            XlsxExportOptions _XlsxExportOptions = new XlsxExportOptions(TextExportMode.Text);
            _XlsxExportOptions.ExportMode = XlsxExportMode.SingleFile;
            _XlsxExportOptions.TextExportMode = TextExportMode.Value;
            switch (extension)
            {
                case ".xls":
                    {
                        GridC.ExportToXls(FileName);
                        break;
                    }
                case ".xlsx":
                    {
                        GridC.ExportToXlsx(FileName, _XlsxExportOptions);
                        break;
                    }
                case ".pdf":
                    {
                        GridC.ExportToPdf(FileName);
                        break;
                    }
            }
        }

        /// <summary>
        /// Runs when a master row is expanded. It hides the DatosProyectos columns NOMBREBD,
        /// CveProyecto and Proyecto in the detail view, and ID when present, leaving Mensajes
        /// visible. The first three lookups are not checked.
        /// </summary>
        private void Export1(object sender, CustomMasterRowEventArgs e)
        {
            var detailView = (ProyectosGridView.GetDetailView(e.RowHandle, e.RelationIndex) as GridView);
            detailView.Columns["NOMBREBD"].Visible = false;
            detailView.Columns["CveProyecto"].Visible = false;
            detailView.Columns["Proyecto"].Visible = false;
            // Columns["ID"] is null when there is no such column, so Contains is false and nothing
            // is hidden.
            if (detailView.Columns.Contains(detailView.Columns["ID"]))
            {
                detailView.Columns["ID"].Visible = false;
            }
        }
        /// <summary>
        /// Called right after the main grid is bound. It hides BD, BDNAME and BDNAME1, then fits
        /// the remaining columns. The three lookups are not checked, so each of these columns is
        /// expected in the bound Estatus table.
        /// </summary>
        public void UpdateDataset()
        {
            ProyectosGridView.Columns["BD"].Visible = false;
            ProyectosGridView.Columns["BDNAME"].Visible = false;
            ProyectosGridView.Columns["BDNAME1"].Visible = false;
            ProyectosGridView.BestFitColumns();
            // The handler is removed before it is added, so each reload keeps a single
            // subscription to MasterRowExpanded.
            ProyectosGridView.MasterRowExpanded -= new CustomMasterRowEventHandler(Export1);
            ProyectosGridView.MasterRowExpanded += new CustomMasterRowEventHandler(Export1);
        }

        #endregion

        #region Events

        /// <summary>
        /// Handles every step sent through FireEvent. SHOWLOADING disables events, sets the wait
        /// cursor and shows the splash; CargaEmpresa and CargaModulo retitle it. SHOWPROYECTOS and
        /// SHOWMODULOS bind data, FINISHED and ERROR hide the splash and re-enable events, CLEAR
        /// empties the main grid, and FINISHAUTO may close the form. Unknown steps are ignored, and
        /// any exception here is shown in a message box.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        {
                            bEnableEvents = true;
                            LoadingSplash.Hide();
                            MessageBox.Show(string.Format("{0}", e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            break;
                        }
                    // No loader here sends SHOWSPLASH; it sets the caption and description from
                    // MssgGral and MssgDet.
                    case "SHOWSPLASH":
                        {
                            LoadingSplash.SetCaption(e.Response.MssgGral);
                            LoadingSplash.SetDescription(e.Response.MssgDet);
                            break;
                        }
                    case "SHOWPROYECTOS":
                        {
                            DataSet ds = (DataSet)e.Response.Obj;
                            // Binding comes before UpdateDataset, because the columns it hides are
                            // created from the bound table.
                            ShowConciliacion(ds);
                            UpdateDataset();
                            break;
                        }
                    case "SHOWMODULOS":
                        {
                            // Index 0 holds the table and index 1 the key, matching VerifyData.
                            DataTable dt = (DataTable)((List<object>)e.Response.ObjList)[0];
                            string modulo = (string)((List<object>)e.Response.ObjList)[1];
                            ShowModulos(dt, modulo);
                            break;
                        }
                    case "CargaEmpresa":
                        {
                            LoadingSplash.Show("Busqueda Informacion de Proyecto", string.Format("Procesando {0}", empresa));
                            break;
                        }
                    case "CargaModulo":
                        {
                            LoadingSplash.Show(string.Format("Busqueda Datos de: {0} ", e.Response.MssgGral), string.Format("Procesando {0}", empresa));
                        break;
                        }
                    case "SHOWLOADING":
                        {
                            // Stays false until FINISHED or ERROR, and the export button checks
                            // it. Each loader fires SHOWLOADING again, so the flag goes false and
                            // back to true once per loader.
                            bEnableEvents = false;
                            Cursor = Cursors.WaitCursor;
                            LoadingSplash.Show("Espere un momento", "Procesando...");
                            break;
                        }
                    // Only the main grid is cleared; pivot grids keep their data until a new
                    // non-empty table arrives.
                    case "CLEAR":
                        {
                            ProyectosGridControl.DataSource = null;
                            break;
                        }
                    case "FINISHED":
                        {
                            // Arrives once per loader and once per binding, so the splash can
                            // close between loaders and reopen on the next SHOWLOADING.
                            LoadingSplash.Hide();
                            bEnableEvents = true;
                            Cursor = Cursors.Default;
                            break;
                        }
                    case "FINISHAUTO":
                        {
                            // Only an automatic run in "I" mode closes the form; "S" mode and
                            // manual runs keep it open.
                            if (isAuto)
                            {
                                if (tipoconsulta == "I")
                                {
                                    this.Close();
                                }
                            }
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        #endregion

        #region Botones
        /// <summary>
        /// Reload button. It switches to "I" mode and replaces Estatus with an empty table, so old
        /// rows are not merged into the new results and the table attached to the previous DataSet
        /// is not reused. It then runs ClearAndLoad on a new thread through RunMethod.
        /// </summary>
        private void barButtonItem2_ItemClick(object sender, ItemClickEventArgs e)
        {
            tipoconsulta = "I";
            Estatus = new DataTable("Estatus");
            CallBack.RunMethod(new Thread(() =>
            {
                ClearAndLoad();
            }));
        }
        #endregion

        #region Dispose

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components is not assigned in InitializeComponent, so it may be null; the
            // null-conditional call covers that before the base class disposes the form.
            if (disposing)
                components?.Dispose();
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        ///     Required method for Designer support - do not modify
        ///     the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AuditaNET.Forms.Dalnolio.xANC750010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ProyectosGridControl = new DevExpress.XtraGrid.GridControl();
            this.ProyectosGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ProyectoTabPane = new DevExpress.XtraBars.Navigation.TabPane();
            this.ProyectosTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.AuditanetTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.AuditanetGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.EmpresaProyecto = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ANIOEmpresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MesEmpresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.EstatusEmpresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CantidadEmpresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.OrigenEmpresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.TipoComprobanteEmpresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.GuardataTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.GuardataGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.EmpresaGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ANIOGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MESGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.EstatusGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CantidadGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.OrigenGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.TipoComprobanteGD = new DevExpress.XtraPivotGrid.PivotGridField();
            this.PagosProveedoresTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.ProveedoresGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.RFCProveedores = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ANIOProveedores = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MESProveedores = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CANTIDADProveedores = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SEMAFOROProveedores = new DevExpress.XtraPivotGrid.PivotGridField();
            this.PagosClientesTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.ClientesGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.RFCClientes = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ANIOClientes = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MESClientes = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CANTIDADClientes = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SEMAFOROClientes = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CancelaNETTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.CancelanetGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.RFCCancela = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ANIOCancela = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MESCancela = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CANTIDADCancela = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ContaNETTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.ContanetGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.RFCPolizas = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ANIOPoliza = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MESPoliza = new DevExpress.XtraPivotGrid.PivotGridField();
            this.CANTIDADPoliza = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ValidanetTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.ValidanetGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.InvertTab = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.InvertGC = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.pivotGridField3 = new DevExpress.XtraPivotGrid.PivotGridField();
            this.pivotGridField4 = new DevExpress.XtraPivotGrid.PivotGridField();
            this.pivotGridField1 = new DevExpress.XtraPivotGrid.PivotGridField();
            this.EstatusCancela = new DevExpress.XtraPivotGrid.PivotGridField();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectoTabPane)).BeginInit();
            this.ProyectoTabPane.SuspendLayout();
            this.ProyectosTab.SuspendLayout();
            this.AuditanetTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.AuditanetGC)).BeginInit();
            this.GuardataTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GuardataGC)).BeginInit();
            this.PagosProveedoresTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ProveedoresGC)).BeginInit();
            this.PagosClientesTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ClientesGC)).BeginInit();
            this.CancelaNETTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.CancelanetGC)).BeginInit();
            this.ContaNETTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ContanetGC)).BeginInit();
            this.ValidanetTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ValidanetGC)).BeginInit();
            this.InvertTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InvertGC)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1,
            this.barButtonItem2});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.False;
            this.RibbonControl.Size = new System.Drawing.Size(778, 141);
            // 
            // RibbonControl.Toolbar
            // 
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ProyectoTabPane);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(778, 417);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Proyectos";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Recargar Informacion";
            this.barButtonItem2.Id = 10;
            this.barButtonItem2.ImageOptions.Image = global::AuditaNET.Properties.Resources.update;
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText;
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Exportar a Excel";
            this.barButtonItem1.Id = 9;
            this.barButtonItem1.ImageOptions.Image = global::AuditaNET.Properties.Resources._2;
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText;
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // ProyectosGridControl
            // 
            this.ProyectosGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProyectosGridControl.Location = new System.Drawing.Point(0, 0);
            this.ProyectosGridControl.MainView = this.ProyectosGridView;
            this.ProyectosGridControl.MenuManager = this.RibbonControl;
            this.ProyectosGridControl.Name = "ProyectosGridControl";
            this.ProyectosGridControl.Size = new System.Drawing.Size(778, 388);
            this.ProyectosGridControl.TabIndex = 0;
            this.ProyectosGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ProyectosGridView});
            // 
            // ProyectosGridView
            // 
            this.ProyectosGridView.GridControl = this.ProyectosGridControl;
            this.ProyectosGridView.Name = "ProyectosGridView";
            this.ProyectosGridView.RowCellStyle += new DevExpress.XtraGrid.Views.Grid.RowCellStyleEventHandler(this.ProyectosGridView_RowCellStyle);
            // 
            // ProyectoTabPane
            // 
            this.ProyectoTabPane.Controls.Add(this.ProyectosTab);
            this.ProyectoTabPane.Controls.Add(this.AuditanetTab);
            this.ProyectoTabPane.Controls.Add(this.GuardataTab);
            this.ProyectoTabPane.Controls.Add(this.PagosProveedoresTab);
            this.ProyectoTabPane.Controls.Add(this.PagosClientesTab);
            this.ProyectoTabPane.Controls.Add(this.CancelaNETTab);
            this.ProyectoTabPane.Controls.Add(this.ContaNETTab);
            this.ProyectoTabPane.Controls.Add(this.ValidanetTab);
            this.ProyectoTabPane.Controls.Add(this.InvertTab);
            this.ProyectoTabPane.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProyectoTabPane.Location = new System.Drawing.Point(0, 0);
            this.ProyectoTabPane.Name = "ProyectoTabPane";
            this.ProyectoTabPane.Pages.AddRange(new DevExpress.XtraBars.Navigation.NavigationPageBase[] {
            this.ProyectosTab,
            this.AuditanetTab,
            this.GuardataTab,
            this.PagosProveedoresTab,
            this.PagosClientesTab,
            this.CancelaNETTab,
            this.ContaNETTab,
            this.ValidanetTab,
            this.InvertTab});
            this.ProyectoTabPane.RegularSize = new System.Drawing.Size(778, 417);
            this.ProyectoTabPane.SelectedPage = this.ProyectosTab;
            this.ProyectoTabPane.Size = new System.Drawing.Size(778, 417);
            this.ProyectoTabPane.TabIndex = 1;
            this.ProyectoTabPane.Text = "tabPane1";
            // 
            // ProyectosTab
            // 
            this.ProyectosTab.Caption = "Proyectos General";
            this.ProyectosTab.Controls.Add(this.ProyectosGridControl);
            this.ProyectosTab.Name = "ProyectosTab";
            this.ProyectosTab.Size = new System.Drawing.Size(778, 388);
            // 
            // AuditanetTab
            // 
            this.AuditanetTab.Caption = "AuditaNET";
            this.AuditanetTab.Controls.Add(this.AuditanetGC);
            this.AuditanetTab.Name = "AuditanetTab";
            this.AuditanetTab.Size = new System.Drawing.Size(778, 388);
            // 
            // AuditanetGC
            // 
            this.AuditanetGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.AuditanetGC.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.EmpresaProyecto,
            this.ANIOEmpresa,
            this.MesEmpresa,
            this.EstatusEmpresa,
            this.CantidadEmpresa,
            this.OrigenEmpresa,
            this.TipoComprobanteEmpresa});
            this.AuditanetGC.Location = new System.Drawing.Point(0, 0);
            this.AuditanetGC.MenuManager = this.RibbonControl;
            this.AuditanetGC.Name = "AuditanetGC";
            this.AuditanetGC.Size = new System.Drawing.Size(778, 388);
            this.AuditanetGC.TabIndex = 0;
            // 
            // EmpresaProyecto
            // 
            this.EmpresaProyecto.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.EmpresaProyecto.AreaIndex = 0;
            this.EmpresaProyecto.Caption = "Empresas";
            this.EmpresaProyecto.FieldName = "Empresa";
            this.EmpresaProyecto.Name = "EmpresaProyecto";
            // 
            // ANIOEmpresa
            // 
            this.ANIOEmpresa.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.ANIOEmpresa.AreaIndex = 0;
            this.ANIOEmpresa.Caption = "Año";
            this.ANIOEmpresa.FieldName = "ANIO";
            this.ANIOEmpresa.Name = "ANIOEmpresa";
            // 
            // MesEmpresa
            // 
            this.MesEmpresa.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MesEmpresa.AreaIndex = 1;
            this.MesEmpresa.Caption = "Mes";
            this.MesEmpresa.FieldName = "MES";
            this.MesEmpresa.Name = "MesEmpresa";
            // 
            // EstatusEmpresa
            // 
            this.EstatusEmpresa.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.EstatusEmpresa.AreaIndex = 4;
            this.EstatusEmpresa.Caption = "Estatus";
            this.EstatusEmpresa.FieldName = "Estatus";
            this.EstatusEmpresa.Name = "EstatusEmpresa";
            // 
            // CantidadEmpresa
            // 
            this.CantidadEmpresa.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.CantidadEmpresa.AreaIndex = 0;
            this.CantidadEmpresa.Caption = "Cantidad";
            this.CantidadEmpresa.FieldName = "CANTIDAD";
            this.CantidadEmpresa.Name = "CantidadEmpresa";
            // 
            // OrigenEmpresa
            // 
            this.OrigenEmpresa.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.OrigenEmpresa.AreaIndex = 2;
            this.OrigenEmpresa.Caption = "Origen";
            this.OrigenEmpresa.FieldName = "ORIGENSAT";
            this.OrigenEmpresa.Name = "OrigenEmpresa";
            // 
            // TipoComprobanteEmpresa
            // 
            this.TipoComprobanteEmpresa.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.TipoComprobanteEmpresa.AreaIndex = 3;
            this.TipoComprobanteEmpresa.Caption = "Tipo Comprobante";
            this.TipoComprobanteEmpresa.FieldName = "TIPOCOMPROBANTESAT";
            this.TipoComprobanteEmpresa.Name = "TipoComprobanteEmpresa";
            // 
            // GuardataTab
            // 
            this.GuardataTab.Caption = "Guardata";
            this.GuardataTab.Controls.Add(this.GuardataGC);
            this.GuardataTab.Name = "GuardataTab";
            this.GuardataTab.Size = new System.Drawing.Size(778, 388);
            // 
            // GuardataGC
            // 
            this.GuardataGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GuardataGC.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.EmpresaGD,
            this.ANIOGD,
            this.MESGD,
            this.EstatusGD,
            this.CantidadGD,
            this.OrigenGD,
            this.TipoComprobanteGD});
            this.GuardataGC.Location = new System.Drawing.Point(0, 0);
            this.GuardataGC.MenuManager = this.RibbonControl;
            this.GuardataGC.Name = "GuardataGC";
            this.GuardataGC.Size = new System.Drawing.Size(778, 388);
            this.GuardataGC.TabIndex = 0;
            // 
            // EmpresaGD
            // 
            this.EmpresaGD.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.EmpresaGD.AreaIndex = 0;
            this.EmpresaGD.Caption = "Empresa";
            this.EmpresaGD.FieldName = "Empresa";
            this.EmpresaGD.Name = "EmpresaGD";
            // 
            // ANIOGD
            // 
            this.ANIOGD.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.ANIOGD.AreaIndex = 0;
            this.ANIOGD.Caption = "Año";
            this.ANIOGD.FieldName = "ANIO";
            this.ANIOGD.Name = "ANIOGD";
            // 
            // MESGD
            // 
            this.MESGD.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MESGD.AreaIndex = 1;
            this.MESGD.Caption = "Mes";
            this.MESGD.FieldName = "MES";
            this.MESGD.Name = "MESGD";
            // 
            // EstatusGD
            // 
            this.EstatusGD.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.EstatusGD.AreaIndex = 4;
            this.EstatusGD.Caption = "Estatus";
            this.EstatusGD.FieldName = "Estatus";
            this.EstatusGD.Name = "EstatusGD";
            // 
            // CantidadGD
            // 
            this.CantidadGD.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.CantidadGD.AreaIndex = 0;
            this.CantidadGD.Caption = "Cantidad";
            this.CantidadGD.FieldName = "CANTIDAD";
            this.CantidadGD.Name = "CantidadGD";
            // 
            // OrigenGD
            // 
            this.OrigenGD.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.OrigenGD.AreaIndex = 2;
            this.OrigenGD.Caption = "Origen";
            this.OrigenGD.FieldName = "ORIGEN";
            this.OrigenGD.Name = "OrigenGD";
            // 
            // TipoComprobanteGD
            // 
            this.TipoComprobanteGD.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.TipoComprobanteGD.AreaIndex = 3;
            this.TipoComprobanteGD.Caption = "Tipo Comprobante";
            this.TipoComprobanteGD.FieldName = "TIPOCOMPROBANTE";
            this.TipoComprobanteGD.Name = "TipoComprobanteGD";
            // 
            // PagosProveedoresTab
            // 
            this.PagosProveedoresTab.Caption = "Pagos Proveedores";
            this.PagosProveedoresTab.Controls.Add(this.ProveedoresGC);
            this.PagosProveedoresTab.Name = "PagosProveedoresTab";
            this.PagosProveedoresTab.Size = new System.Drawing.Size(778, 388);
            // 
            // ProveedoresGC
            // 
            this.ProveedoresGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProveedoresGC.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.RFCProveedores,
            this.ANIOProveedores,
            this.MESProveedores,
            this.CANTIDADProveedores,
            this.SEMAFOROProveedores});
            this.ProveedoresGC.Location = new System.Drawing.Point(0, 0);
            this.ProveedoresGC.MenuManager = this.RibbonControl;
            this.ProveedoresGC.Name = "ProveedoresGC";
            this.ProveedoresGC.Size = new System.Drawing.Size(778, 388);
            this.ProveedoresGC.TabIndex = 0;
            // 
            // RFCProveedores
            // 
            this.RFCProveedores.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.RFCProveedores.AreaIndex = 0;
            this.RFCProveedores.Caption = "RFC";
            this.RFCProveedores.FieldName = "RFCEMPRESA";
            this.RFCProveedores.Name = "RFCProveedores";
            this.RFCProveedores.Width = 112;
            // 
            // ANIOProveedores
            // 
            this.ANIOProveedores.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.ANIOProveedores.AreaIndex = 0;
            this.ANIOProveedores.Caption = "Año";
            this.ANIOProveedores.FieldName = "ANIO";
            this.ANIOProveedores.Name = "ANIOProveedores";
            // 
            // MESProveedores
            // 
            this.MESProveedores.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MESProveedores.AreaIndex = 1;
            this.MESProveedores.Caption = "Mes";
            this.MESProveedores.FieldName = "MES";
            this.MESProveedores.Name = "MESProveedores";
            // 
            // CANTIDADProveedores
            // 
            this.CANTIDADProveedores.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.CANTIDADProveedores.AreaIndex = 0;
            this.CANTIDADProveedores.Caption = "Cantidad";
            this.CANTIDADProveedores.FieldName = "CANTIDAD";
            this.CANTIDADProveedores.Name = "CANTIDADProveedores";
            // 
            // SEMAFOROProveedores
            // 
            this.SEMAFOROProveedores.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.SEMAFOROProveedores.AreaIndex = 2;
            this.SEMAFOROProveedores.Caption = "SEMAFORO";
            this.SEMAFOROProveedores.FieldName = "SEMAFORO";
            this.SEMAFOROProveedores.Name = "SEMAFOROProveedores";
            this.SEMAFOROProveedores.Width = 190;
            // 
            // PagosClientesTab
            // 
            this.PagosClientesTab.Caption = "Pagos Clientes";
            this.PagosClientesTab.Controls.Add(this.ClientesGC);
            this.PagosClientesTab.Name = "PagosClientesTab";
            this.PagosClientesTab.Size = new System.Drawing.Size(778, 388);
            // 
            // ClientesGC
            // 
            this.ClientesGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ClientesGC.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.RFCClientes,
            this.ANIOClientes,
            this.MESClientes,
            this.CANTIDADClientes,
            this.SEMAFOROClientes});
            this.ClientesGC.Location = new System.Drawing.Point(0, 0);
            this.ClientesGC.MenuManager = this.RibbonControl;
            this.ClientesGC.Name = "ClientesGC";
            this.ClientesGC.Size = new System.Drawing.Size(778, 388);
            this.ClientesGC.TabIndex = 0;
            // 
            // RFCClientes
            // 
            this.RFCClientes.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.RFCClientes.AreaIndex = 0;
            this.RFCClientes.Caption = "RFC";
            this.RFCClientes.FieldName = "RFCEMPRESA";
            this.RFCClientes.Name = "RFCClientes";
            // 
            // ANIOClientes
            // 
            this.ANIOClientes.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.ANIOClientes.AreaIndex = 0;
            this.ANIOClientes.Caption = "Año";
            this.ANIOClientes.FieldName = "ANIO";
            this.ANIOClientes.Name = "ANIOClientes";
            // 
            // MESClientes
            // 
            this.MESClientes.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MESClientes.AreaIndex = 1;
            this.MESClientes.Caption = "Mes";
            this.MESClientes.FieldName = "MES";
            this.MESClientes.Name = "MESClientes";
            // 
            // CANTIDADClientes
            // 
            this.CANTIDADClientes.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.CANTIDADClientes.AreaIndex = 0;
            this.CANTIDADClientes.Caption = "Cantidad";
            this.CANTIDADClientes.FieldName = "CANTIDAD";
            this.CANTIDADClientes.Name = "CANTIDADClientes";
            // 
            // SEMAFOROClientes
            // 
            this.SEMAFOROClientes.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.SEMAFOROClientes.AreaIndex = 2;
            this.SEMAFOROClientes.Caption = "SEMAFORO";
            this.SEMAFOROClientes.FieldName = "SEMAFORO";
            this.SEMAFOROClientes.Name = "SEMAFOROClientes";
            this.SEMAFOROClientes.Width = 190;
            // 
            // CancelaNETTab
            // 
            this.CancelaNETTab.Caption = "Cancelanet";
            this.CancelaNETTab.Controls.Add(this.CancelanetGC);
            this.CancelaNETTab.Name = "CancelaNETTab";
            this.CancelaNETTab.Size = new System.Drawing.Size(778, 388);
            // 
            // CancelanetGC
            // 
            this.CancelanetGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.CancelanetGC.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.RFCCancela,
            this.ANIOCancela,
            this.MESCancela,
            this.CANTIDADCancela,
            this.EstatusCancela});
            this.CancelanetGC.Location = new System.Drawing.Point(0, 0);
            this.CancelanetGC.MenuManager = this.RibbonControl;
            this.CancelanetGC.Name = "CancelanetGC";
            this.CancelanetGC.Size = new System.Drawing.Size(778, 388);
            this.CancelanetGC.TabIndex = 0;
            // 
            // RFCCancela
            // 
            this.RFCCancela.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.RFCCancela.AreaIndex = 0;
            this.RFCCancela.Caption = "RFC";
            this.RFCCancela.FieldName = "RFCReceptor";
            this.RFCCancela.Name = "RFCCancela";
            // 
            // ANIOCancela
            // 
            this.ANIOCancela.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.ANIOCancela.AreaIndex = 0;
            this.ANIOCancela.Caption = "Año";
            this.ANIOCancela.FieldName = "ANIO";
            this.ANIOCancela.Name = "ANIOCancela";
            // 
            // MESCancela
            // 
            this.MESCancela.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MESCancela.AreaIndex = 1;
            this.MESCancela.Caption = "Mes";
            this.MESCancela.FieldName = "MES";
            this.MESCancela.Name = "MESCancela";
            // 
            // CANTIDADCancela
            // 
            this.CANTIDADCancela.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.CANTIDADCancela.AreaIndex = 0;
            this.CANTIDADCancela.Caption = "Cantidad";
            this.CANTIDADCancela.FieldName = "CANTIDAD";
            this.CANTIDADCancela.Name = "CANTIDADCancela";
            // 
            // ContaNETTab
            // 
            this.ContaNETTab.Caption = "ContaNET";
            this.ContaNETTab.Controls.Add(this.ContanetGC);
            this.ContaNETTab.Name = "ContaNETTab";
            this.ContaNETTab.Size = new System.Drawing.Size(778, 388);
            // 
            // ContanetGC
            // 
            this.ContanetGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ContanetGC.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.RFCPolizas,
            this.ANIOPoliza,
            this.MESPoliza,
            this.CANTIDADPoliza});
            this.ContanetGC.Location = new System.Drawing.Point(0, 0);
            this.ContanetGC.MenuManager = this.RibbonControl;
            this.ContanetGC.Name = "ContanetGC";
            this.ContanetGC.Size = new System.Drawing.Size(778, 388);
            this.ContanetGC.TabIndex = 0;
            // 
            // RFCPolizas
            // 
            this.RFCPolizas.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.RFCPolizas.AreaIndex = 0;
            this.RFCPolizas.Caption = "RFC";
            this.RFCPolizas.FieldName = "RFCContribuyente";
            this.RFCPolizas.Name = "RFCPolizas";
            // 
            // ANIOPoliza
            // 
            this.ANIOPoliza.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.ANIOPoliza.AreaIndex = 0;
            this.ANIOPoliza.Caption = "Año";
            this.ANIOPoliza.FieldName = "ANIO";
            this.ANIOPoliza.Name = "ANIOPoliza";
            // 
            // MESPoliza
            // 
            this.MESPoliza.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MESPoliza.AreaIndex = 1;
            this.MESPoliza.Caption = "Mes";
            this.MESPoliza.FieldName = "MES";
            this.MESPoliza.Name = "MESPoliza";
            // 
            // CANTIDADPoliza
            // 
            this.CANTIDADPoliza.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.CANTIDADPoliza.AreaIndex = 0;
            this.CANTIDADPoliza.Caption = "Cantidad";
            this.CANTIDADPoliza.FieldName = "CANTIDAD";
            this.CANTIDADPoliza.Name = "CANTIDADPoliza";
            // 
            // ValidanetTab
            // 
            this.ValidanetTab.Caption = "ValidaNET";
            this.ValidanetTab.Controls.Add(this.ValidanetGC);
            this.ValidanetTab.Name = "ValidanetTab";
            this.ValidanetTab.Size = new System.Drawing.Size(778, 388);
            // 
            // ValidanetGC
            // 
            this.ValidanetGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ValidanetGC.Location = new System.Drawing.Point(0, 0);
            this.ValidanetGC.MenuManager = this.RibbonControl;
            this.ValidanetGC.Name = "ValidanetGC";
            this.ValidanetGC.Size = new System.Drawing.Size(778, 388);
            this.ValidanetGC.TabIndex = 0;
            // 
            // InvertTab
            // 
            this.InvertTab.Caption = "InvertXML";
            this.InvertTab.Controls.Add(this.InvertGC);
            this.InvertTab.Name = "InvertTab";
            this.InvertTab.Size = new System.Drawing.Size(778, 388);
            // 
            // InvertGC
            // 
            this.InvertGC.Dock = System.Windows.Forms.DockStyle.Fill;
            this.InvertGC.Location = new System.Drawing.Point(0, 0);
            this.InvertGC.MenuManager = this.RibbonControl;
            this.InvertGC.Name = "InvertGC";
            this.InvertGC.Size = new System.Drawing.Size(778, 388);
            this.InvertGC.TabIndex = 0;
            // 
            // pivotGridField3
            // 
            this.pivotGridField3.AreaIndex = 0;
            this.pivotGridField3.Name = "pivotGridField3";
            // 
            // pivotGridField4
            // 
            this.pivotGridField4.AreaIndex = 0;
            this.pivotGridField4.Name = "pivotGridField4";
            // 
            // pivotGridField1
            // 
            this.pivotGridField1.AreaIndex = 0;
            this.pivotGridField1.Name = "pivotGridField1";
            // 
            // EstatusCancela
            // 
            this.EstatusCancela.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.EstatusCancela.AreaIndex = 2;
            this.EstatusCancela.Caption = "Estatus Cancelacion";
            this.EstatusCancela.FieldName = "ESTATUS";
            this.EstatusCancela.Name = "EstatusCancela";
            // 
            // xANC750010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(778, 582);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC750010.IconOptions.Icon")));
            this.Name = "xANC750010";
            this.Text = "xANC750010";
            this.Load += new System.EventHandler(this.xANC750010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectoTabPane)).EndInit();
            this.ProyectoTabPane.ResumeLayout(false);
            this.ProyectosTab.ResumeLayout(false);
            this.AuditanetTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.AuditanetGC)).EndInit();
            this.GuardataTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GuardataGC)).EndInit();
            this.PagosProveedoresTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ProveedoresGC)).EndInit();
            this.PagosClientesTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ClientesGC)).EndInit();
            this.CancelaNETTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.CancelanetGC)).EndInit();
            this.ContaNETTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ContanetGC)).EndInit();
            this.ValidanetTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ValidanetGC)).EndInit();
            this.InvertTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.InvertGC)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        /// <summary>
        /// Export button, wired to barButtonItem1_ItemClick in InitializeComponent.
        /// </summary>
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        /// <summary>
        /// Master grid bound to Estatus. Its RowCellStyle handler colors the status cells, and its
        /// detail rows come from RelacionProyecto.
        /// </summary>
        private DevExpress.XtraGrid.GridControl ProyectosGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ProyectosGridView;
        private DevExpress.XtraBars.Navigation.TabNavigationPage ProyectosTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage AuditanetTab;
        private DevExpress.XtraBars.Navigation.TabPane ProyectoTabPane;
        private DevExpress.XtraBars.Navigation.TabNavigationPage GuardataTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage PagosProveedoresTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage PagosClientesTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage CancelaNETTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage ContaNETTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage ValidanetTab;
        private DevExpress.XtraBars.Navigation.TabNavigationPage InvertTab;
        /// <summary>
        /// Its pivot fields bind by name to Empresa, ANIO, MES, Estatus, CANTIDAD, ORIGENSAT and
        /// TIPOCOMPROBANTESAT, the columns the AuditaNET loader's table is expected to provide.
        /// </summary>
        private DevExpress.XtraPivotGrid.PivotGridControl AuditanetGC;
        private DevExpress.XtraPivotGrid.PivotGridField EmpresaProyecto;
        private DevExpress.XtraPivotGrid.PivotGridField ANIOEmpresa;
        private DevExpress.XtraPivotGrid.PivotGridField MesEmpresa;
        private DevExpress.XtraPivotGrid.PivotGridField EstatusEmpresa;
        private DevExpress.XtraPivotGrid.PivotGridField CantidadEmpresa;
        private DevExpress.XtraPivotGrid.PivotGridField pivotGridField3;
        private DevExpress.XtraPivotGrid.PivotGridField pivotGridField4;
        private DevExpress.XtraPivotGrid.PivotGridField pivotGridField1;
        /// <summary>
        /// Same layout as the AuditaNET pivot, but origin and voucher type are read from ORIGEN and
        /// TIPOCOMPROBANTE.
        /// </summary>
        private DevExpress.XtraPivotGrid.PivotGridControl GuardataGC;
        private DevExpress.XtraPivotGrid.PivotGridField EmpresaGD;
        private DevExpress.XtraPivotGrid.PivotGridField ANIOGD;
        private DevExpress.XtraPivotGrid.PivotGridField MESGD;
        private DevExpress.XtraPivotGrid.PivotGridField EstatusGD;
        private DevExpress.XtraPivotGrid.PivotGridField CantidadGD;
        /// <summary>
        /// The supplier pivot and the customer pivot below both expect the RFCEMPRESA, ANIO, MES,
        /// CANTIDAD and SEMAFORO columns.
        /// </summary>
        private DevExpress.XtraPivotGrid.PivotGridControl ProveedoresGC;
        private DevExpress.XtraPivotGrid.PivotGridControl ClientesGC;
        /// <summary>
        /// Expects RFCReceptor, ANIO, MES, CANTIDAD and ESTATUS; the ContaNET pivot below expects
        /// RFCContribuyente, ANIO, MES and CANTIDAD.
        /// </summary>
        private DevExpress.XtraPivotGrid.PivotGridControl CancelanetGC;
        private DevExpress.XtraPivotGrid.PivotGridControl ContanetGC;
        /// <summary>
        /// No fields are added to this pivot or to InvertGC in InitializeComponent.
        /// </summary>
        private DevExpress.XtraPivotGrid.PivotGridControl ValidanetGC;
        private DevExpress.XtraPivotGrid.PivotGridControl InvertGC;
        private DevExpress.XtraPivotGrid.PivotGridField RFCProveedores;
        private DevExpress.XtraPivotGrid.PivotGridField ANIOProveedores;
        private DevExpress.XtraPivotGrid.PivotGridField MESProveedores;
        private DevExpress.XtraPivotGrid.PivotGridField CANTIDADProveedores;
        private DevExpress.XtraPivotGrid.PivotGridField RFCClientes;
        private DevExpress.XtraPivotGrid.PivotGridField ANIOClientes;
        private DevExpress.XtraPivotGrid.PivotGridField MESClientes;
        private DevExpress.XtraPivotGrid.PivotGridField CANTIDADClientes;
        private DevExpress.XtraPivotGrid.PivotGridField RFCCancela;
        private DevExpress.XtraPivotGrid.PivotGridField ANIOCancela;
        private DevExpress.XtraPivotGrid.PivotGridField MESCancela;
        private DevExpress.XtraPivotGrid.PivotGridField CANTIDADCancela;
        private DevExpress.XtraPivotGrid.PivotGridField RFCPolizas;
        private DevExpress.XtraPivotGrid.PivotGridField ANIOPoliza;
        private DevExpress.XtraPivotGrid.PivotGridField MESPoliza;
        private DevExpress.XtraPivotGrid.PivotGridField CANTIDADPoliza;
        /// <summary>
        /// Reload button, wired to barButtonItem2_ItemClick, which forces "I" mode before loading
        /// again.
        /// </summary>
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private PivotGridField OrigenEmpresa;
        private PivotGridField TipoComprobanteEmpresa;
        private PivotGridField OrigenGD;
        private PivotGridField TipoComprobanteGD;
        private PivotGridField SEMAFOROProveedores;
        private PivotGridField SEMAFOROClientes;
        private PivotGridField EstatusCancela;
    }

    #endregion

    #endregion
}
