/*
 * Builds payment-reconciliation reports for several companies and shows them in three pivot tabs,
 * each paired with a hidden flat grid bound to the same table. A search button hands
 * GetEmpresasAuditaNET to CallBack inside a new thread. That method reads companies and branches
 * from an XML file into dtSucursales, builds a connection string per branch, loads each company's
 * rows and derives per-month summary rows. LoadFormOnThread or LoadFormOnThreadEjecutivo then
 * binds the result through Invoke. The Ejecutivo flag, set by whichever button was pressed,
 * chooses the date-range branch for tabs one and two or the yearly branch for tab three, and so
 * also the shape of the returned list. Progress goes through CallBack.FireEvent with StepCustom
 * strings that CallBack_GralCallBack switches on, and the bEnableEvents flag set there gates the
 * flat export.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid;
using DevExpress.XtraPivotGrid;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.Data.PivotGrid;
using System.ServiceModel;
using DevExpress.XtraEditors.Controls;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using System.IO;
using System.Diagnostics;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using System.Threading;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace AuditaNET.Forms.Dalnolio
{
    public partial class xANC730010 : eBookGeneralRibbonForm
    {

        /// <summary>
        /// Set by the caller before Load runs. Only the exact text "PROVEEDORES" selects supplier
        /// mode; any other value, null included, selects client mode. It is passed unchanged to
        /// CargarReporteAnualResumido and decides which tables insertBulk writes to.
        /// </summary>
        public string OrigenSAT { set; get; }
        /// <summary>
        /// Only the value "I" makes GetEmpresasAuditaNET read the configuration and load data. With
        /// any other value that method skips all loading and returns the result tables as they
        /// stand.
        /// </summary>
        public string tipoconsulta { set; get; }

        #region Local Variables
        /// <summary>
        /// PC, PCD, PSC and PA hold document counts per semaphore colour. GetEmpresasAuditaNET
        /// overwrites them for each month. The date-range branch then overwrites them again with
        /// whole-range counts for the company being processed.
        /// pivotGridControl1_FieldValueDisplayText reads whatever values they hold last.
        /// </summary>
        private int PC = 0; // PAGOS CONCILIADOS
        private int PCD = 0; // PAGOS CONCILIADOS CON DIFERENCIAS
        private int PSC = 0; // PAGOS NO CONCILIADOS
        private int PA = 0; // PAGOS AUDITANET
        /// <summary>
        /// The Total* doubles are scratch sums that GetEmpresasAuditaNET recomputes for each month.
        /// Each one is set to 0 when its semaphore has no documents that month. A DataTable.Compute
        /// SUM over no rows returns DBNull, and the empty text of DBNull would make Double.Parse
        /// throw.
        /// </summary>
        private Double TotalImportadoV = 0; // TOTAL IMPORTADO - VERDE
        private Double TotalPagadoSATV = 0; //TOTAL PAGADO SAT - VERDE
        private Double TotalImportadoA = 0; // TOTAL IMPORTADO - AMARILLO
        private Double TotalPagadoSATA = 0; //TOTAL PAGADO SAT - AMARILLO
        private Double TotalImportadoR = 0; // TOTAL IMPORTADO - ROJO
        private Double TotalPagadoSATR = 0; //TOTAL PAGADO SAT - ROJO
        private Double TotalImportado = 0; // TOTAL IMPORTADO
        private Double TotalPagadoSAT = 0; //TOTAL PAGADO SAT
        private Double TotalPagos = 0; // TOTAL PAGOS
        private Double TotalImportadoAu = 0; //TOTAL IMPORTADO - AUDITANET
        private Double TotalMONTOPagoV = 0; //TOTAL MONTO PAGO - VERDE
        private Double TotalMONTOPagoA = 0; //TOTAL MONTO PAGO - AMARILLO
        private Double TotalMONTOPagoR = 0; //TOTAL MONTO PAGO - ROJO
        private Double TotalMONTOPagoSATV = 0; //TOTAL MONTO PAGO SAT - VERDE
        private Double TotalMONTOPagoSATA = 0; //TOTAL MONTO PAGO SAT - AMARILLO
        private Double TotalMONTOPagoSATR = 0; //TOTAL MONTO PAGO SAT - ROJO
        private Double TotalPagadoSATAudita = 0; //TOTAL PAGADO SAT - AUDITANET
        private Double totalMontoPAgoSatAudita = 0; //TOTAL MONTO PAGO SAT - AUDITANET
        /// <summary>
        /// One-letter origin, "P" or "C", set in Load and passed to CargarReporteEjecutivo in both
        /// branches.
        /// </summary>
        private string origen = string.Empty;
        private string conciliados = "";
        private string conciliadosdif = "";
        private string sinconciliar = "";
        private string auditanet = "";
        /// <summary>
        /// Created anew on every search click, with CallBack_GralCallBack subscribed to it. It
        /// stays null until the first search, and the ribbon handlers have to allow for that.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Panel splash that CallBack_GralCallBack shows and hides. It is also created only by the
        /// search clicks, so any step that touches it needs a search to have run first.
        /// </summary>
        CTRL_LoadingSplash Splash;
        /// <summary>
        /// Holds one row per company branch read from the XML file. Its columns come from
        /// CreateTableSucursales, which Load calls. Each search clears its rows before they are
        /// reloaded.
        /// </summary>
        DataTable dtSucursales = new DataTable();
        /// <summary>
        /// Gathers the yearly rows of every company, by Merge, for tab three. Only
        /// searchaniobutton_Click clears it.
        /// </summary>
        DataTable dtConcentrado = new DataTable();
        /// <summary>
        /// The list GetEmpresasAuditaNET returns. The same instance is cleared and refilled on each
        /// call: one table for the yearly search, two for the date-range search.
        /// </summary>
        List<DataTable> dtConcentradoList = new List<DataTable>();
        /// <summary>
        /// Detail rows of every company from CargarReporteEjecutivo, with SEMAFORO rewritten to
        /// carry counts. Bound to pivotGridControl1 and to the hidden gridControl1.
        /// </summary>
        DataTable dtConcentradoEjecutivo = new DataTable();
        /// <summary>
        /// Per-month summary rows built from the detail rows. Bound to pivotGridControl2 and to the
        /// hidden gridControl2.
        /// </summary>
        DataTable dtConcentradoEjecutiboGeneral = new DataTable();
        /// <summary>
        /// True for the date-range search and false for the yearly search. It chooses the branch
        /// inside GetEmpresasAuditaNET and the tables that method returns.
        /// </summary>
        bool Ejecutivo;
        /// <summary>
        /// Name of the company being processed. The CargaEmpresa splash message shows it.
        /// </summary>
        string empresa = "";
        /// <summary>
        /// Dates held as text. The click handler uses them only to test for empty values; the
        /// worker thread overwrites them from the editors before it queries.
        /// </summary>
        String FhaIni = "";
        String FhaFin = "";
        #endregion Local Variables
        public xANC730010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Sets the form up once. It wires the tab-change handler and the pivotGridControl3
        /// handlers, defaults both dates to today and the year box to the current year, builds the
        /// dtSucursales schema, and sets the title and origin from OrigenSAT.
        /// </summary>
        private void xANC730010_Load(object sender, EventArgs e)
        {
            this.WindowState = FormWindowState.Maximized;
            // Both limits take the current size, so the form cannot be resized after this.
            MinimumSize = this.Size;
            MaximumSize = this.Size;
            FormNameBarStaticItem.Caption = this.Name;
            Text = "Reportes Ejecutivos";
            // SelectedPageChanging fires before the new page is shown, so the filter bar switches
            // together with the page.
            TabControl.SelectedPageChanging += TabControl_selecting;
            pivotGridControl3.CustomCellDisplayText += pivotGridControl3_CustomCellDisplayText;
            pivotGridControl3.CustomCellValue += pivotGridControl3_CustomCellValue;
            dateEdit1.EditValue = DateTime.Today;
            dateEdit2.EditValue = DateTime.Today;
            aniotextedit.EditValue = DateTime.Today.Year.ToString();

            // Must run before any search, because GetEmpresasAuditaNET fills the columns this
            // creates, looking them up by name.
            CreateTableSucursales();

            FormNameBarStaticItem.Caption = this.Name;
            // Exact comparison: "PROVEEDORES" gives origen "P" and the [Proveedores] title suffix.
            // Anything else gives "C" and [Clientes].
            if (OrigenSAT == "PROVEEDORES")
            {
                this.Text = this.Text + " [Proveedores]";
                origen = "P";

            }
            else
            {
                this.Text = this.Text + " [Clientes]";
                origen = "C";
            }
        }
        /// <summary>
        /// Starts the date-range search that fills tabs one and two. It clears the three tables,
        /// sets Ejecutivo, and creates a fresh CallBack and Splash before it checks the dates. An
        /// empty date therefore still leaves the tables cleared and the objects replaced.
        /// </summary>
        private void SearchButton_Click(object sender, EventArgs e)
        {
            try
            {
                dtConcentradoEjecutiboGeneral.Clear();
                dtConcentradoEjecutivo.Clear();
                dtSucursales.Clear();
                Ejecutivo = true;

                CallBack = new CLS_BackgroundCallBack();
                Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Panel, HorzAlignment.Default);
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                // Convert.ToString turns a null EditValue into an empty string, which is the case
                // the check below tests.
                FhaIni = Convert.ToString(dateEdit1.EditValue);
                FhaFin = Convert.ToString(dateEdit2.EditValue);
                if (FhaIni == "" || FhaFin == "")
                {
                    MessageBox.Show("Las fechas no pueden estar vacias");
                }
                else
                {
                    // LoadFormOnThreadEjecutivo runs on the thread given to RunMethod, and it
                    // shares the form's fields and tables with the UI.
                    CallBack.RunMethod(new System.Threading.Thread(() =>
                    {
                        LoadFormOnThreadEjecutivo();
                    }));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        /// <summary>
        /// Starts the yearly search for tab three. Unlike the date-range search, it does no input
        /// check. A year that int.Parse cannot read fails inside GetEmpresasAuditaNET once a
        /// company returns yearly rows, and that method shows the message.
        /// </summary>
        private void searchaniobutton_Click(object sender, EventArgs e)
        {

            // Only dtConcentrado is cleared; the date-range tables keep their rows and their
            // bindings.
            dtConcentrado.Clear();
            dtSucursales.Clear();
            Ejecutivo = false;
            CallBack = new CLS_BackgroundCallBack();
            Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Panel, HorzAlignment.Default);
            CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
            CallBack.RunMethod(new System.Threading.Thread(() =>
            {
                LoadFormOnThread();
            }));
        }
        /// <summary>
        /// CallBack is created only by the search buttons. Before any search this line throws, and
        /// the catch swallows it.
        /// </summary>
        private void barButtonItem2_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                // Tab indexes follow the order in which the pages are added: 0 is No Documento
                // Pago, 1 is Resumen General and 2 is Resumen Anual Pagos. This handler exports
                // the pivot grid of the selected tab, not its flat grid.
                switch (TabControl.SelectedTabPageIndex)
                {
                    case 0:
                        CLS_Excel.ExportAndOpenExcelFile(pivotGridControl1);
                        break;
                    case 1:
                        CLS_Excel.ExportAndOpenExcelFile(pivotGridControl2);
                        break;
                    case 2:
                        CLS_Excel.ExportAndOpenExcelFile(pivotGridControl3);
                        break;
                }
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
            catch (Exception ex)
            {
                // With CallBack null no splash or message is shown, so a click before any search
                // has no visible effect.
                if (CallBack != null)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
                    MessageBox.Show(ex.Message);
                }
            }

        }
        /// <summary>
        /// This method uses CallBack created by an earlier search, when there is one. It has no try
        /// block, unlike the export handler.
        /// </summary>
        private void barButtonItem1_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The null checks let expanding work before any search, only without the splash.
            // SHOWLOADING and FINISHED match cases in CallBack_GralCallBack.
            if (CallBack != null)
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
            // ExpandAll opens every row and column group of the pivot grid on the selected tab.
            // Any other index does nothing.
            switch (TabControl.SelectedTabPageIndex)
            {
                case 0:
                    pivotGridControl1.ExpandAll();
                    break;
                case 1:
                    pivotGridControl2.ExpandAll();
                    break;
                case 2:
                    pivotGridControl3.ExpandAll();
                    break;
            }
            if (CallBack != null)
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
        }
        /// <summary>
        /// Mirrors the expand handler: it calls CollapseAll on the selected tab's pivot grid and
        /// uses the same optional splash.
        /// </summary>
        private void CollapseBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (CallBack != null)
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
            switch (TabControl.SelectedTabPageIndex)
            {
                case 0:
                    pivotGridControl1.CollapseAll();
                    break;
                case 1:
                    pivotGridControl2.CollapseAll();
                    break;
                case 2:
                    pivotGridControl3.CollapseAll();
                    break;
            }
            if (CallBack != null)
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
        }
        /// <summary>
        /// Runs the flat export of the selected tab's hidden grid. Before any search CallBack is
        /// null, so this call throws and the empty catch ends the click silently.
        /// </summary>
        private void barButtonItem3_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // ExportToExcel moves itself onto the UI thread with Invoke, so starting it on
                // another thread still lets it show the save dialog.
                this.CallBack.RunMethod(new Thread(() => this.ExportToExcel()));
            }
            catch (Exception) 
            { 
            }
        }

        /// <summary>
        /// Rewrites row total captions in pivotGridControl1 to include the counts in PC, PSC, PCD
        /// and PA. Only a row total whose text equals one of the four listed captions exactly is
        /// changed; column totals and any other text stay as they are.
        /// </summary>
        private void pivotGridControl1_FieldValueDisplayText(object sender, PivotFieldDisplayTextEventArgs e)
        {
            if (e.ValueType == PivotGridValueType.Total)
            {
                if (e.IsColumn == true)
                {
                    Console.Write("1");
                }
                else
                {
                    // The four captions are also kept in fields, built from the same counters at
                    // the moment this event fires.
                    conciliados = "VERDE / CONCILIADOS TOTAL (" + PC.ToString() + " Documentos)";
                    sinconciliar = "ROJO / SIN CONCILIAR TOTAL (" + PSC.ToString() + " Documentos)";
                    conciliadosdif = "AMARILLO / CONCILIADOS CON DIFERENCIAS TOTAL (" + PCD.ToString() + " Documentos)";
                    auditanet = "NARANJA / SOLO AUDITANET TOTAL (" + PA.ToString() + " Documentos)";
                    if (e.DisplayText.ToString() == "VERDE / CONCILIADOS Total")
                    {
                        e.DisplayText = "VERDE / CONCILIADOS TOTAL (" + PC.ToString() + " Documentos)";
                    }
                    else if (e.DisplayText.ToString() == "ROJO / SIN CONCILIAR Total")
                    {
                        e.DisplayText = "ROJO / SIN CONCILIAR TOTAL (" + PSC.ToString() + " Documentos)";
                    }
                    else if (e.DisplayText.ToString() == "AMARILLO / CONCILIADOS CON DIFERENCIAS Total")
                    {
                        e.DisplayText = "AMARILLO / CONCILIADOS CON DIFERENCIAS TOTAL (" + PCD.ToString() + " Documentos)";
                    }
                    else if (e.DisplayText.ToString() == "NARANJA / SOLO AUDITANET Total")
                    {
                        e.DisplayText = "NARANJA / SOLO AUDITANET TOTAL (" + PA.ToString() + " Documentos)";
                    }
                }
            }
        }

        #region Tabs
        /// <summary>
        /// Switches the filter bar between the date range, used by the first two tabs, and the year
        /// box, used by the yearly tab. The incoming page is matched by its Text, so changing the
        /// caption "Resumen Anual Pagos" in the designer would stop the year controls from
        /// appearing.
        /// </summary>
        public void TabControl_selecting(Object sender, DevExpress.XtraTab.TabPageChangingEventArgs e)
        {

            if (e.Page.Text == "Resumen Anual Pagos")
            {
                label1.Visible = false;
                label2.Visible = false;
                dateEdit1.Visible = false;
                dateEdit2.Visible = false;
                SearchButton.Visible = false;
                aniolabel.Visible = true;
                aniotextedit.Visible = true;
                searchaniobutton.Visible = true;
            }
            else
            {
                label1.Visible = true;
                label2.Visible = true;
                dateEdit1.Visible = true;
                dateEdit2.Visible = true;
                SearchButton.Visible = true;
                aniolabel.Visible = false;
                aniotextedit.Visible = false;
                searchaniobutton.Visible = false;
            }
        }

        public void pivotGridControl3_CustomCellDisplayText(Object sender, DevExpress.XtraPivotGrid.PivotCellDisplayTextEventArgs e)
        {
        }

        #endregion
        /// <summary>
        /// Handles the StepCustom strings fired through CallBack and ignores unknown ones.
        /// SHOWLOADING clears bEnableEvents and shows the wait cursor and the splash; HIDELOADING
        /// and FINISHED undo all three. Every load or export that fires SHOWLOADING must therefore
        /// also fire one of the other two, which the finally blocks of the workers do.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":
                        MessageBox.Show(e.Response.StrValue);
                        break;
                    case "CANCELLED":
                        MessageBox.Show("Proceso cancelado por el usuario.");
                        break;
                    case "CargaEmpresa":
                        // Uses the empresa field, which is set just before this step is fired for
                        // each company.
                        Splash.Show("Busqueda de pagos", string.Format("Procesando {0}", empresa));
                        break;
                    case "SETCOMBOORIGEN":
                        // Application.DoEvents processes pending window messages so the form can
                        // repaint.
                        Application.DoEvents();
                        break;
                    case "SHOWLOADING":
                        bEnableEvents = false;
                        this.Cursor = Cursors.WaitCursor;
                        Splash.Show("Espere un momento", "Procesando...");
                        break;
                    case "HIDELOADING":
                        Splash.Hide();
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        try
                        {
                            CLS_xtraGridControl ObjExport = new CLS_xtraGridControl();
                        }
                        catch
                        {
                           
                        }
                        break;
                    case "FINISHED":
                        Splash.Hide();
                        bEnableEvents = true;
                        this.Cursor = Cursors.Default;
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        #region Obtención de datos tabs paginación
        /// <summary>
        /// Loads the rows of every configured branch and returns them: only the yearly table when
        /// Ejecutivo is false, otherwise the detail table and then the summary table. An error for
        /// one company shows a message and the loop moves on to the next. An error outside that
        /// per-company block ends the loop, and the tables keep what was merged so far.
        /// </summary>
        List<DataTable> GetEmpresasAuditaNET()
        {
            DataSet dtEmpresas;
            DataTable dt = new DataTable();
            DataTable dtl = new DataTable();
            DataTable dtm = new DataTable();
            string filePATH = string.Empty;
            CLS_PagosERP_BAL Pagos = new CLS_PagosERP_BAL();
            CLS_EstatusProyectos_BAL Estatus = new CLS_EstatusProyectos_BAL();
            try
            {
                if (tipoconsulta == "I")
                {
                    // The config file lives in the current directory. When it is missing, it is
                    // first written from the embedded resource, so the first run creates it.
                    filePATH = System.Environment.CurrentDirectory + "\\EmpresasAuditaNETConfig.xml";
                    if (File.Exists(filePATH) == false)
                    {
                        StreamWriter swus = new StreamWriter(filePATH);
                        swus.Write(AuditaNET.Properties.Resources.EmpresasAuditaNETConfig);
                        swus.Close();
                    }
                    dtEmpresas = new DataSet();
                    // The code below expects tables named Empresa and Sucursal that are linked by
                    // their Empresa_Id columns. Optional columns are copied only when present.
                    dtEmpresas.ReadXml(filePATH);
                    DataRow NewRow;
                    // cont tells whether NewRow is still unused. Take Empresa 1 with branches A
                    // (Empresa_Id 1), B (2) and C (1). A fills the row made before the loop, and
                    // cont becomes 2. B gets a new row that is never added. C gets a new row that
                    // is added. Empresa 1 ends with two rows, and cont goes back to 1 for the next
                    // company.
                    int cont = 1;
                    if ((((dtEmpresas != null)) && ((dtEmpresas.Tables.Count > 0))))
                    {                          
                        if (dtEmpresas.Tables.Contains("Empresa") == true)
                        {
                            foreach (DataRow RowEmpresa in dtEmpresas.Tables["Empresa"].Rows)
                            {
                                NewRow = dtSucursales.NewRow();
                                if (dtEmpresas.Tables["Empresa"].Columns.Contains("Descripcion") == true)
                                {
                                    NewRow["Empresa"] = RowEmpresa["Descripcion"];
                                }
                                if (dtEmpresas.Tables.Contains("Sucursal") == true && dtEmpresas.Tables["Sucursal"].Rows.Count > 0)
                                {
                                    // The casts require Empresa_Id to be an int column in both
                                    // tables. A branch is kept only when its Empresa_Id equals the
                                    // company's. A company with no matching branch adds no rows.
                                    int id_Emp = (int)RowEmpresa["Empresa_Id"];
                                    foreach (DataRow rowSuc in dtEmpresas.Tables["Sucursal"].Rows)
                                    {
                                        if (cont > 1)
                                        {
                                            NewRow = dtSucursales.NewRow();
                                            NewRow["Empresa"] = RowEmpresa["Descripcion"];
                                        }
                                        if ((int)rowSuc["Empresa_Id"] == id_Emp)
                                        {
                                          
                                            if (dtEmpresas.Tables["Sucursal"].Columns.Contains("Descripcion") == true)
                                            {
                                                NewRow["Sucursal"] = rowSuc["Descripcion"];
                                            }
                                            if (dtEmpresas.Tables["Sucursal"].Columns.Contains("Proyecto") == true)
                                            {
                                                NewRow["IdProyect"] = rowSuc["Proyecto"];
                                            }
                                            if (dtEmpresas.Tables["Sucursal"].Columns.Contains("Division") == true)
                                            {
                                                NewRow["Division"] = rowSuc["Division"];
                                            }
                                            dtSucursales.Rows.Add(NewRow);
                                            cont++;
                                        }
                                    }
                                    cont = 1;
                                }
                            }
                        }

                        string connString = string.Empty;
                        if (dtSucursales != null && dtSucursales.Rows.Count > 0)
                        {
                            foreach (DataRow rowProject in dtSucursales.Rows)
                            {
                                // Set before CargaEmpresa is fired, so the splash names this
                                // company.
                                empresa = rowProject["Empresa"].ToString();

                                // A new proxy and license check are made for each branch.
                                // GetProject supplies the server, database and credentials used in
                                // the connection string below.
                                CLS_LicenseServiceProxy service = new CLS_LicenseServiceProxy();

                                service.LicenseServiceActive();

                                CLS_ProjectInfo Projects = new CLS_ProjectInfo();
                                // IdProyect is DBNull when the XML branch has no Proyecto column.
                                // The cast then throws outside the per-company try, so the outer
                                // catch stops the whole loop.
                                int wIdProyect = (int)rowProject["IdProyect"];
                                Projects = service.GetProject(wIdProyect);

                                connString = string.Format("Server={0};Database={1};User Id={2};Password={3};",
                                        Projects.EbookServer,
                                        Projects.EbookDatabase,
                                        Projects.EbookUser,
                                        Projects.EbookPassword);
                                // Per-company try: an error inside it shows its message, and the
                                // loop continues with the next branch.
                                try
                                {
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CargaEmpresa" });
                                    if (Ejecutivo == false)
                                    {
                                        // Reads the editor from this thread. Load puts the current
                                        // year there as text.
                                        string anio = aniotextedit.EditValue.ToString();
                                        // Yearly rows for this company. The code below reads their
                                        // ORIGEN, MES, CANTIDAD and MONTOPAGO columns. A company
                                        // with no rows adds nothing to tab three.
                                        dt = Pagos.CargarReporteAnualResumido(connString, anio, OrigenSAT);
                                        if (dt != null && dt.Rows.Count > 0)
                                        {
                                            DataTable dtexcel = new DataTable();
                                            // The first and last days of the year in yyyy-MM-dd,
                                            // so the detail query covers the whole year. int.Parse
                                            // throws for a year that is not a number, and the
                                            // per-company catch reports it.
                                            string Desde = new DateTime(int.Parse(anio), 1, 1).ToString("yyyy-MM-dd");
                                            string Hasta = new DateTime(int.Parse(anio), 12, 31).ToString("yyyy-MM-dd");
                                            dtexcel = Pagos.CargarReporteEjecutivo(Desde, Hasta, connString, origen);
                                            // The first column of the first detail row becomes the
                                            // RFC label of every row built for this company. With
                                            // no detail rows this throws, and the company is
                                            // skipped.
                                            string rfc = dtexcel.Rows[0][0].ToString();
                                            dtl = new DataTable();
                                            // Schema of the rows merged into dt for
                                            // pivotGridControl3. The numeric prefixes on the
                                            // ORIGEN and SEMAFOROANUAL values keep them in that
                                            // order when sorted as text.
                                            dtl.Columns.Add("ORIGEN", typeof(string));
                                            dtl.Columns.Add("RFC", typeof(string));
                                            dtl.Columns.Add("MES", typeof(string));
                                            dtl.Columns.Add("ANIO", typeof(int));
                                            dtl.Columns.Add("MONTOPAGO", typeof(double));
                                            dtl.Columns.Add("SEMAFOROANUAL", typeof(string));
                                            dtl.Columns.Add("CANTIDAD", typeof(int));
                                            DataRow filanew = dtl.NewRow();
                                            DataView view = new DataView(dtexcel);
                                            // Distinct MES_PAGO values of the detail rows. Only
                                            // months with company detail data get rows; a month
                                            // found only in dt gets none.
                                            DataTable dtexclusico = view.ToTable(true, "MES_PAGO");
                                            foreach (DataRow row in dtexclusico.Rows)
                                            {
                                                string mes = row["MES_PAGO"].ToString();
                                                // Compute returns an object, so the count goes
                                                // through ToString and int.Parse. The sum is taken
                                                // only when the count is positive, because a SUM
                                                // over no rows is DBNull.
                                                int cantidadexcel = (int.Parse(dtexcel.Compute("count(NO_DOCUMENTO)", "[IS_LAYOUT]='EMPRESA' AND [MES_PAGO]='" + mes + "'").ToString()));
                                                double montoempresa = cantidadexcel > 0 ? (double.Parse(dtexcel.Compute("SUM(MONTOPAGO)", "[IS_LAYOUT]='EMPRESA' AND [MES_PAGO]='" + mes + "'").ToString())) : 0;
                                                // SAT side of the month, taken from dt. The
                                                // empty-string checks turn a DBNull sum, when dt has
                                                // no SAT row that month, into 0.
                                                object objsatc = dt.Compute("sum(CANTIDAD)", "[ORIGEN]='2. SAT' AND [MES]='" + mes + "'");
                                                object objsatmonto = dt.Compute("sum(MONTOPAGO)", "[ORIGEN]='2. SAT' AND [MES]='" + mes + "'");
                                                int cantidadsatc = objsatc.ToString() == "" ? 0 : int.Parse(objsatc.ToString());
                                                double montosat = objsatmonto.ToString() == "" ? 0 : double.Parse(objsatmonto.ToString());
                                                // Company row: the count and amount of the detail
                                                // rows whose IS_LAYOUT is EMPRESA.
                                                filanew = dtl.NewRow();
                                                filanew["ORIGEN"] = "1. EMPRESA";
                                                filanew["RFC"] = rfc;
                                                filanew["MES"] = mes;
                                                // The year string is converted to the int column
                                                // when assigned.
                                                filanew["ANIO"] = anio;
                                                filanew["MONTOPAGO"] = montoempresa;
                                                filanew["SEMAFOROANUAL"] = "";
                                                filanew["CANTIDAD"] = cantidadexcel;
                                                dtl.Rows.Add(filanew);

                                                // Difference row, SAT minus company. Example: SAT
                                                // with 12 documents for 1,100 and the company with
                                                // 10 for 1,000 give CANTIDAD 2 and MONTOPAGO 100. A
                                                // negative value means the company side is larger.
                                                filanew = dtl.NewRow();
                                                filanew["ORIGEN"] = "4. DIFERENCIA_SAT_VS_EMPRESA";
                                                filanew["RFC"] = rfc;
                                                filanew["MES"] = mes;
                                                filanew["ANIO"] = anio;
                                                filanew["MONTOPAGO"] = montosat - montoempresa;
                                                filanew["SEMAFOROANUAL"] = "";
                                                filanew["CANTIDAD"] = cantidadsatc - cantidadexcel;
                                                dtl.Rows.Add(filanew);
                                                // The row just added carries this ORIGEN, so the
                                                // block runs for every month. It adds four more rows
                                                // under the same ORIGEN, one per semaphore colour.
                                                if (filanew["ORIGEN"].ToString() == "4. DIFERENCIA_SAT_VS_EMPRESA")
                                                {
                                                    PC = (int.Parse(dtexcel.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString()));
                                                    PSC = (int.Parse(dtexcel.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString()));
                                                    PCD = (int.Parse(dtexcel.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString()));
                                                    PA = (int.Parse(dtexcel.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='4. NARANJA / SOLO SAT' AND [MES_PAGO] = '" + mes + "'").ToString()));
                                                    // Green, yellow and red sum MONTOPAGO; orange sums
                                                    // MONTOPAGOSAT. Each sum is 0 when its count is 0.
                                                    TotalImportadoV = PC > 0 ? (Double.Parse(dtexcel.Compute("SUM(MONTOPAGO)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString())) : 0;
                                                    TotalImportadoA = PCD > 0 ? (Double.Parse(dtexcel.Compute("SUM(MONTOPAGO)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                    TotalImportadoR = PSC > 0 ? (Double.Parse(dtexcel.Compute("SUM(MONTOPAGO)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                    TotalImportadoAu = PA > 0 ? (Double.Parse(dtexcel.Compute("SUM(MONTOPAGOSAT)", "[SEMAFORO]='4. NARANJA / SOLO SAT' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                    filanew = dtl.NewRow();
                                                    filanew["ORIGEN"] = "4. DIFERENCIA_SAT_VS_EMPRESA";
                                                    filanew["RFC"] = rfc;
                                                    filanew["MES"] = mes;
                                                    filanew["ANIO"] = anio;
                                                    filanew["MONTOPAGO"] = TotalImportadoV;
                                                    filanew["SEMAFOROANUAL"] = "1. VERDE / CONCILIADOS";
                                                    filanew["CANTIDAD"] = PC;
                                                    dtl.Rows.Add(filanew);
                                                    filanew = dtl.NewRow();
                                                    filanew["ORIGEN"] = "4. DIFERENCIA_SAT_VS_EMPRESA";
                                                    filanew["RFC"] = rfc;
                                                    filanew["MES"] = mes;
                                                    filanew["ANIO"] = anio;
                                                    filanew["MONTOPAGO"] = TotalImportadoA;                                                       
                                                    filanew["SEMAFOROANUAL"] = "2. AMARILLO / CONCILIADOS CON DIFERENCIAS"; 
                                                    filanew["CANTIDAD"] = PCD;
                                                    dtl.Rows.Add(filanew);
                                                    filanew = dtl.NewRow();
                                                    filanew["ORIGEN"] = "4. DIFERENCIA_SAT_VS_EMPRESA";
                                                    filanew["RFC"] = rfc;
                                                    filanew["MES"] = mes;
                                                    filanew["ANIO"] = anio;
                                                    filanew["MONTOPAGO"] = TotalImportadoR;                        
                                                    filanew["SEMAFOROANUAL"] = "3. ROJO / SIN COMPLEMENTO DE PAGO";
                                                    filanew["CANTIDAD"] = PSC;
                                                    dtl.Rows.Add(filanew);
                                                    filanew = dtl.NewRow();
                                                    filanew["ORIGEN"] = "4. DIFERENCIA_SAT_VS_EMPRESA";
                                                    filanew["RFC"] = rfc;
                                                    filanew["MES"] = mes;
                                                    filanew["ANIO"] = anio;
                                                    // Its count and amount come from the detail rows
                                                    // whose SEMAFORO is "4. NARANJA / SOLO SAT".
                                                    filanew["MONTOPAGO"] = TotalImportadoAu;                                                     
                                                    filanew["SEMAFOROANUAL"] = "4. NARANJA / SOLO AUDITANET";
                                                    filanew["CANTIDAD"] = PA;
                                                    dtl.Rows.Add(filanew);
                                                }
                                            }
                                            // Merge copies dtl's rows into dt and adds any dtl
                                            // column that dt lacks, such as SEMAFOROANUAL. The
                                            // combined set then joins earlier companies' rows in
                                            // dtConcentrado.
                                            dt.Merge(dtl);
                                            dtConcentrado.Merge(dt);
                                        }
                                    }
                                    else
                                    {

                                        // Read again from the editors on this thread.
                                        // DateTime.ToString uses the current culture's format,
                                        // unlike the yyyy-MM-dd strings of the yearly branch.
                                        FhaIni = dateEdit1.EditValue.ToString();
                                        FhaFin = dateEdit2.EditValue.ToString();

                                        // Detail rows for this company and date range. The code
                                        // below reads SEMAFORO, MES_PAGO, ANIOPAGO, NO_DOCUMENTO,
                                        // IMPORTE_PAGADO, IMPORTE_PAGADOSAT, MONTOPAGO and
                                        // MONTOPAGOSAT.
                                        dtm = Pagos.CargarReporteEjecutivo(FhaIni, FhaFin, connString, origen);
                                        if (dtm != null && dtm.Rows.Count > 0)
                                        {
                                            string rfc = dtm.Rows[0][0].ToString();
                                            dtl = new DataTable();
                                            // Schema of the summary rows. The column names match
                                            // the FieldName values of pivotGridControl2 and
                                            // gridView2, which is how they bind.
                                            dtl.Columns.Add("EMPRESA", typeof(string));
                                            dtl.Columns.Add("ISLAYOUT", typeof(string));
                                            dtl.Columns.Add("SEMAFORO_GENERAL", typeof(string));
                                            dtl.Columns.Add("ANIO", typeof(int));
                                            dtl.Columns.Add("MES", typeof(string));
                                            dtl.Columns.Add("NUMERO_DOCUMENTOS", typeof(int));
                                            dtl.Columns.Add("%_DOCUMENTOS", typeof(double));
                                            dtl.Columns.Add("IMPORTE_PAGADO_MN_GENERAL", typeof(double));
                                            dtl.Columns.Add("%_IMPORTE_MN", typeof(double));
                                            dtl.Columns.Add("IMPORTE_PAGADO_SAT_MN_GENERAL", typeof(double));
                                            dtl.Columns.Add("DIFERENCIA_GENERAL", typeof(double));
                                            dtl.Columns.Add("MONTO_PAGO_GENERAL", typeof(double));
                                            dtl.Columns.Add("MONTO_PAGO_GENERAL_SAT", typeof(double));
                                            DataRow filanew = dtl.NewRow();
                                            DataView view = new DataView(dtm);
                                            // Distinct (MES_PAGO, ANIOPAGO) pairs. Each pair
                                            // yields four summary rows: three marked EMPRESA and
                                            // one marked SAT.
                                            DataTable dtexclusico = view.ToTable(true, "MES_PAGO", "ANIOPAGO");
                                            foreach (DataRow row in dtexclusico.Rows)
                                            {
                                                string mes = row["MES_PAGO"].ToString();
                                                int anioini = int.Parse(row["ANIOPAGO"].ToString());
                                                // Counts per semaphore for this month. They
                                                // overwrite the PC, PSC, PCD and PA fields on every
                                                // pass.
                                                PC = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString()));
                                                PSC = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString()));
                                                PCD = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString()));
                                                PA = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='4. NARANJA / SOLO SAT' AND [MES_PAGO] = '" + mes + "'").ToString()));
                                                // All documents of the month, whatever their
                                                // semaphore. The document percentages below divide
                                                // by this count.
                                                TotalPagos = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[MES_PAGO] = '" + mes + "'").ToString()));
                                                TotalImportado = TotalPagos > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADO)", "[MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalPagadoSAT = TotalPagos > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADOSAT)", "[MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalImportadoV = PC > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADO)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString())) : 0;
                                                TotalImportadoA = PCD > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADO)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalImportadoR = PSC > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADO)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalPagadoSATV = PC > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADOSAT)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString())) : 0;
                                                TotalPagadoSATA = PCD > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADOSAT)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalPagadoSATR = PSC > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADOSAT)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalPagadoSATAudita = PA > 0 ? (Double.Parse(dtm.Compute("SUM(IMPORTE_PAGADOSAT)", "[SEMAFORO]='4. NARANJA / SOLO SAT' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalMONTOPagoV = PC > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGO)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString())) : 0;
                                                TotalMONTOPagoA = PCD > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGO)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalMONTOPagoR = PSC > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGO)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalMONTOPagoSATV = PC > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGOSAT)", "[SEMAFORO]='1. VERDE / CONCILIADOS' AND [MES_PAGO]='" + mes + "'").ToString())) : 0;
                                                TotalMONTOPagoSATA = PCD > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGOSAT)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                TotalMONTOPagoSATR = PSC > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGOSAT)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;
                                                totalMontoPAgoSatAudita = PA > 0 ? (Double.Parse(dtm.Compute("SUM(MONTOPAGOSAT)", "[SEMAFORO]='4. NARANJA / SOLO SAT' AND [MES_PAGO] = '" + mes + "'").ToString())) : 0;

                                                filanew = dtl.NewRow();
                                                filanew["EMPRESA"] = rfc;
                                                filanew["ISLAYOUT"] = "EMPRESA";
                                                filanew["SEMAFORO_GENERAL"] = "1. VERDE / CONCILIADOS";
                                                filanew["NUMERO_DOCUMENTOS"] = PC;
                                                // PC is an int and TotalPagos a double, so this is
                                                // floating-point division. Example: 3 green
                                                // documents out of 5 give 0.6, shown as 60% by the
                                                // P0 format. When TotalImportado is 0, 0/0 gives
                                                // NaN, which the consolidated copy later replaces
                                                // with 0.
                                                filanew["%_DOCUMENTOS"] = PC / TotalPagos;
                                                filanew["IMPORTE_PAGADO_MN_GENERAL"] = TotalImportadoV;
                                                filanew["%_IMPORTE_MN"] = (TotalImportadoV / TotalImportado);
                                                filanew["IMPORTE_PAGADO_SAT_MN_GENERAL"] = TotalPagadoSATV;
                                                // The difference is the SAT amount minus the company
                                                // amount: 5,000 against 4,800 gives 200.
                                                filanew["DIFERENCIA_GENERAL"] = TotalMONTOPagoSATV - TotalMONTOPagoV;
                                                filanew["ANIO"] = anioini;
                                                filanew["MES"] = mes;
                                                filanew["MONTO_PAGO_GENERAL"] = TotalMONTOPagoV;
                                                filanew["MONTO_PAGO_GENERAL_SAT"] = TotalMONTOPagoSATV;
                                                dtl.Rows.Add(filanew);
                                                filanew = dtl.NewRow();
                                                filanew["EMPRESA"] = rfc;
                                                filanew["ISLAYOUT"] = "EMPRESA";
                                                filanew["SEMAFORO_GENERAL"] = "2. AMARILLO / CONCILIADOS CON DIFERENCIAS";
                                                filanew["NUMERO_DOCUMENTOS"] = PCD;
                                                filanew["%_DOCUMENTOS"] = PCD / TotalPagos;
                                                filanew["IMPORTE_PAGADO_MN_GENERAL"] = TotalImportadoA;
                                                filanew["%_IMPORTE_MN"] = (TotalImportadoA / TotalImportado);
                                                filanew["IMPORTE_PAGADO_SAT_MN_GENERAL"] = TotalPagadoSATA;
                                                filanew["DIFERENCIA_GENERAL"] = TotalMONTOPagoSATA - TotalMONTOPagoA;
                                                filanew["ANIO"] = anioini;
                                                filanew["MES"] = mes;
                                                filanew["MONTO_PAGO_GENERAL"] = TotalMONTOPagoA;
                                                filanew["MONTO_PAGO_GENERAL_SAT"] = TotalMONTOPagoSATA;
                                                dtl.Rows.Add(filanew);
                                                filanew = dtl.NewRow();
                                                filanew["EMPRESA"] = rfc;
                                                filanew["ISLAYOUT"] = "EMPRESA";
                                                filanew["SEMAFORO_GENERAL"] = "3. ROJO / SIN COMPLEMENTO DE PAGO";
                                                filanew["NUMERO_DOCUMENTOS"] = PSC;
                                                filanew["%_DOCUMENTOS"] = PSC / TotalPagos;
                                                filanew["IMPORTE_PAGADO_MN_GENERAL"] = TotalImportadoR;
                                                filanew["%_IMPORTE_MN"] = (TotalImportadoR / TotalImportado);
                                                filanew["IMPORTE_PAGADO_SAT_MN_GENERAL"] = TotalPagadoSATR;
                                                filanew["DIFERENCIA_GENERAL"] = TotalMONTOPagoSATR - TotalMONTOPagoR;
                                                filanew["ANIO"] = anioini;
                                                filanew["MES"] = mes;
                                                filanew["MONTO_PAGO_GENERAL"] = TotalMONTOPagoR;
                                                filanew["MONTO_PAGO_GENERAL_SAT"] = TotalMONTOPagoSATR;
                                                dtl.Rows.Add(filanew);
                                                filanew = dtl.NewRow();
                                                filanew["EMPRESA"] = rfc;
                                                // The orange row is marked SAT and has no company
                                                // amounts. Its import percentage is 0, and its
                                                // difference equals the SAT amount.
                                                filanew["ISLAYOUT"] = "SAT";
                                                filanew["SEMAFORO_GENERAL"] = "4. NARANJA / SOLO SAT";
                                                filanew["NUMERO_DOCUMENTOS"] = PA;
                                                filanew["%_DOCUMENTOS"] = PA / TotalPagos;
                                                filanew["IMPORTE_PAGADO_MN_GENERAL"] = 0;
                                                filanew["%_IMPORTE_MN"] = 0;
                                                filanew["IMPORTE_PAGADO_SAT_MN_GENERAL"] = TotalPagadoSATAudita;
                                                filanew["DIFERENCIA_GENERAL"] = totalMontoPAgoSatAudita;
                                                filanew["ANIO"] = anioini;
                                                filanew["MES"] = mes;
                                                filanew["MONTO_PAGO_GENERAL"] = 0;
                                                filanew["MONTO_PAGO_GENERAL_SAT"] = totalMontoPAgoSatAudita;
                                                dtl.Rows.Add(filanew);
                                            }
                                            // Recounts over the whole range instead of per month.
                                            // These counts are written into SEMAFORO below and
                                            // stay in the fields for the total captions of
                                            // pivotGridControl1.
                                            PC = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='1. VERDE / CONCILIADOS'").ToString()));
                                            PSC = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='3. ROJO / SIN COMPLEMENTO DE PAGO'").ToString()));
                                            PCD = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='2. AMARILLO / CONCILIADOS CON DIFERENCIAS'").ToString()));
                                            PA = (int.Parse(dtm.Compute("count(NO_DOCUMENTO)", "[SEMAFORO]='4. NARANJA / SOLO SAT'").ToString()));
                                            // Appends this company's count to each detail row's
                                            // SEMAFORO; for example, "1. VERDE / CONCILIADOS"
                                            // becomes "1. VERDE / CONCILIADOS (12 Documentos)". A
                                            // rewritten value matches none of the later tests.
                                            // Companies with different counts group under
                                            // different labels once merged.
                                            foreach (DataRow dtf in dtm.Rows)
                                            {
                                                if (dtf["SEMAFORO"].ToString() == ("1. VERDE / CONCILIADOS"))
                                                {
                                                    dtf.SetField("SEMAFORO", "1. VERDE / CONCILIADOS (" + PC.ToString() + " Documentos)");
                                                }
                                                if (dtf["SEMAFORO"].ToString() == ("3. ROJO / SIN COMPLEMENTO DE PAGO"))
                                                {
                                                    dtf.SetField("SEMAFORO", "3. ROJO / SIN COMPLEMENTO DE PAGO (" + PSC.ToString() + " Documentos)");
                                                }
                                                if (dtf["SEMAFORO"].ToString() == ("2. AMARILLO / CONCILIADOS CON DIFERENCIAS"))
                                                {
                                                    dtf.SetField("SEMAFORO", "2. AMARILLO / CONCILIADOS CON DIFERENCIAS (" + PCD.ToString() + " Documentos)");
                                                }
                                                if (dtf["SEMAFORO"].ToString() == ("4. NARANJA / SOLO SAT"))
                                                {
                                                    dtf.SetField("SEMAFORO", "4. NARANJA / SOLO SAT (" + PA.ToString() + " Documentos)");
                                                }
                                            }
                                            // Both tables grow by Merge across companies.
                                            // SearchButton_Click clears them before each search.
                                            dtConcentradoEjecutivo.Merge(dtm);
                                            dtConcentradoEjecutiboGeneral.Merge(dtl);
                                        }
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    MessageBox.Show(ex.Message);
                                }
                            }
                            // After all companies, and only for the date-range search, the results
                            // are copied to the consolidated store when existConsolidado reports
                            // that one exists.
                            if (Ejecutivo && Estatus.existConsolidado())
                            {
                                // Copy duplicates rows and schema, so the NaN cleanup and the
                                // insert leave the bound tables untouched.
                                DataTable dtemp = dtConcentradoEjecutivo.Copy();
                                DataTable dta = dtConcentradoEjecutiboGeneral.Copy();
                                foreach (DataRow fil in dta.Rows)
                                {
                                    // NaN comes from 0/0 in the percentage columns; such values
                                    // become 0 before insertion.
                                    double ImporteMN = Convert.ToDouble(fil["%_IMPORTE_MN"]);
                                    double DocumentosP = Convert.ToDouble(fil["%_DOCUMENTOS"]);
                                    if (Double.IsNaN(ImporteMN))
                                        fil["%_IMPORTE_MN"] = 0;
                                    if (Double.IsNaN(DocumentosP))
                                        fil["%_DOCUMENTOS"] = 0;
                                }
                                // The target tables depend on OrigenSAT: the Prov tables for
                                // suppliers, the CLI tables otherwise.
                                if (OrigenSAT == "PROVEEDORES")
                                {
                                    Estatus.insertBulk(dtemp, "PAGOSEJECUTIVOERPProv");
                                    Estatus.insertBulk(dta, "PAGOSCONCENTRADOEJECUTIVOERPProv");
                                }
                                else
                                {
                                    Estatus.insertBulk(dtemp, "PAGOSEJECUTIVOERPCLI");
                                    Estatus.insertBulk(dta, "PAGOSCONCENTRADOEJECUTIVOERPCLI");
                                }
                            }
                        }
                    }
                    else
                    {
                        // Reached when the XML file yields no tables. Answering yes opens
                        // xANP200113 as a modal dialog. Either way the method then returns the
                        // result tables without loading.
                        if (MessageBox.Show("El archivo EmpresasAuditaNETConfig.xml no tiene registros." + "¿Desea Configurar el archivo XML?", "Error de Lectura",
                            MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                        {
                            AuditaNET.Forms.Articulo69.xANP200113 frmEmpresas = new AuditaNET.Forms.Articulo69.xANP200113();
                            frmEmpresas.ShowDialog();
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
            // Runs even after an error, so the caller always gets one table (yearly) or two (date
            // range) to index.
            dtConcentradoList.Clear();

            if (!Ejecutivo)
            {
                dtConcentradoList.Add(dtConcentrado);
            }
            else
            {
                dtConcentradoList.Add(dtConcentradoEjecutivo);
                dtConcentradoList.Add(dtConcentradoEjecutiboGeneral);
            }
            return dtConcentradoList;
        }
        #endregion

        /// <summary>
        /// Worker for the yearly search. It fires SHOWLOADING and loads through
        /// GetEmpresasAuditaNET with Ejecutivo false. It then binds the single table to
        /// pivotGridControl3 and the hidden gridControl3 through Invoke, because WinForms controls
        /// must be changed on their UI thread. The finally block fires HIDELOADING whether or not
        /// loading failed.
        /// </summary>
        private void LoadFormOnThread()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                List<DataTable> dtConcentrado = new List<DataTable>();
                string wAnio = aniotextedit.EditValue.ToString();
                dtConcentrado = GetEmpresasAuditaNET();
                Invoke(new MethodInvoker(delegate
                {
                    // Index 0 exists because GetEmpresasAuditaNET adds dtConcentrado even after an
                    // error.
                    pivotGridControl3.DataSource = dtConcentrado[0];
                    gridControl3.DataSource = dtConcentrado[0];
                }));
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = ex.Message });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDELOADING" });
            }
        }
        /// <summary>
        /// Worker for the date-range search. It follows the LoadFormOnThread pattern, binding the
        /// detail table to pivotGridControl1 and gridControl1 and the summary table to
        /// pivotGridControl2 and gridControl2.
        /// </summary>
        private void LoadFormOnThreadEjecutivo()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
                List<DataTable> dtConcentrado = new List<DataTable>();
                dtConcentrado = GetEmpresasAuditaNET();
                Invoke(new MethodInvoker(delegate
                {
                    pivotGridControl1.DataSource = dtConcentrado[0];
                    pivotGridControl2.DataSource = dtConcentrado[1];
                    gridControl1.DataSource = dtConcentrado[0];
                    gridControl2.DataSource = dtConcentrado[1];
                }));
            }
            catch (Exception ex)
            {
                // The ERROR text matches the case in CallBack_GralCallBack that shows StrValue in
                // a message box.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", StrValue = ex.Message });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDELOADING" });
            }
        }

        /// <summary>
        /// Replaces dtSucursales with an empty table of four columns. IdProyect is typed int so
        /// GetEmpresasAuditaNET can cast it directly, and the Empresa, Sucursal and Division names
        /// must match the ones used there.
        /// </summary>
        public void CreateTableSucursales()
        {
            dtSucursales = new DataTable("Sucursales");
            dtSucursales.Columns.Add("Empresa", typeof(string));
            dtSucursales.Columns.Add("Sucursal", typeof(string));
            dtSucursales.Columns.Add("IdProyect", typeof(int));
            dtSucursales.Columns.Add("Division", typeof(string));
        }
        /// <summary>
        /// Fills the custom total cells of pivotGridControl3. Ordinary cells return at once; custom
        /// total cells take the value GetCustomTotalValue computes from the summary values behind
        /// them.
        /// </summary>
        private void pivotGridControl3_CustomCellValue(object sender, PivotCellValueEventArgs e)
        {
            if (e.ColumnCustomTotal == null && e.RowCustomTotal == null) return;
            // Get the values of all the visible cells affected by the custom total.
            ArrayList values = GetSummaryValues(e);

            // Get the custom total name, its data field and calculate its value.
            string customTotalName = GetCustomTotalName(e);
            string datafield = GetDataFielName(e);
            e.Value = GetCustomTotalValue(values, customTotalName, datafield);
        }

        /// <summary>
        /// The custom total's Tag holds its name. The column total is used when both totals exist.
        /// </summary>
        string GetCustomTotalName(PivotCellValueEventArgs e)
        {
            if (e.ColumnCustomTotal == null)
                return e.RowCustomTotal.Tag.ToString();
            else
                return e.ColumnCustomTotal.Tag.ToString();
        }
        /// <summary>
        /// Gives e.DataField for row totals and the row custom total's Tag for column totals.
        /// GetCustomTotalValue compares the result with CANTIDAD and MONTOPAGO.
        /// </summary>
        string GetDataFielName(PivotCellValueEventArgs e)
        {
            if (e.ColumnCustomTotal == null)
                return e.DataField.ToString();
            else
                return e.RowCustomTotal.Tag.ToString();
        }

        /// <summary>
        /// Collects the non-null values of e.DataField from each row of the summary source behind
        /// the cell. Nulls are skipped, so the list can be shorter than ds.RowCount.
        /// </summary>
        ArrayList GetSummaryValues(PivotCellValueEventArgs e)
        {
            // Get the summary values for individual pivot cells.
            ArrayList values = new ArrayList();
            PivotSummaryDataSource ds = e.CreateSummaryDataSource();
            for (int i = 0; i < ds.RowCount; i++)
            {
                object value = ds.GetValue(i, e.DataField);
                if (value != null)
                    values.Add(value);
            }
            return values;
        }

        /// <summary>
        /// Only a total tagged "Total de Comprobantes" gets a value, and only for CANTIDAD or
        /// MONTOPAGO. The value is the first collected value, not a sum. Example: a first value of
        /// 1234.6 on MONTOPAGO gives 1,235 with the current culture's currency symbol under C0. An
        /// empty list or any other name gives null.
        /// </summary>
        object GetCustomTotalValue(ArrayList values, string customTotalName, string datafield)
        {
            if (values.Count == 0) return null;
            switch (customTotalName)
            {
                case "Total de Comprobantes":
                    if (datafield == "CANTIDAD")
                    {
                        return values[0].ToString();
                    } else if (datafield == "MONTOPAGO")
                    {
                        return (double.Parse(values[0].ToString())).ToString("C0");
                    }
                    else
                        return null;
                default: return null;
            }
        }

        /// <summary>
        /// Exports the selected tab's hidden flat grid through a save dialog on the UI thread.
        /// bEnableEvents works as a busy flag: when it is false, as while SHOWLOADING is in effect,
        /// the click does nothing. Otherwise this method clears it, and it is restored either on
        /// cancel or by the FINISHED step of ExportToExceltoPdf.
        /// </summary>
        private void ExportToExcel()
        {
            base.Invoke(new MethodInvoker(delegate
            {
                switch (TabControl.SelectedTabPageIndex)
                {
                    case 0:
                        if (this.bEnableEvents)
                        {
                            this.bEnableEvents = false;
                            this.Cursor = Cursors.WaitCursor;
                            if (this.gridControl1 != null)
                            {
                                using (SaveFileDialog saveFileDialog = new SaveFileDialog())
                                {
                                    // The filter offers only .xlsx, so ExportToExceltoPdf normally
                                    // takes its .xlsx case.
                                    saveFileDialog.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                                    if (saveFileDialog.ShowDialog() != DialogResult.Cancel)
                                    {
                                        this.ExportToExceltoPdf(saveFileDialog.FileName, this.gridView1, this.gridControl1, false);
                                    }
                                    else
                                    {
                                        this.bEnableEvents = true;
                                        this.Cursor = Cursors.Default;
                                    }
                                }
                            }
                        }
                        break;
                    case 1:
                        if (this.bEnableEvents)
                        {
                            this.bEnableEvents = false;
                            this.Cursor = Cursors.WaitCursor;
                            if (this.gridControl1 != null)
                            {
                                using (SaveFileDialog saveFileDialog = new SaveFileDialog())
                                {
                                    saveFileDialog.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                                    if (saveFileDialog.ShowDialog() != DialogResult.Cancel)
                                    {
                                        this.ExportToExceltoPdf(saveFileDialog.FileName, this.gridView2, this.gridControl2, false);
                                    }
                                    else
                                    {
                                        this.bEnableEvents = true;
                                        this.Cursor = Cursors.Default;
                                    }
                                }
                            }
                        }
                        break;
                    case 2:
                        if (this.bEnableEvents)
                        {
                            this.bEnableEvents = false;
                            this.Cursor = Cursors.WaitCursor;
                            if (this.gridControl1 != null)
                            {
                                using (SaveFileDialog saveFileDialog = new SaveFileDialog())
                                {
                                    saveFileDialog.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                                    if (saveFileDialog.ShowDialog() != DialogResult.Cancel)
                                    {
                                        this.ExportToExceltoPdf(saveFileDialog.FileName, this.gridView3, this.gridControl3, false);
                                    }
                                    else
                                    {
                                        this.bEnableEvents = true;
                                        this.Cursor = Cursors.Default;
                                    }
                                }
                            }
                        }
                        break;
                    default:
                        break;
                }
            }));
        }
        /// <summary>
        /// Writes GridC to FileName in the format its extension names, opens the file with its
        /// associated program and reports the result. The print options set on DataView carry into
        /// the export.
        /// </summary>
        private void ExportToExceltoPdf(string FileName, GridView DataView, GridControl GridC, bool AutoSize)
        {
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWLOADING" });
            // Lower-cased so that .XLSX also matches. An extension other than .xls, .xlsx or .pdf
            // writes nothing, and the outcome then depends on whether a file already exists at
            // that path.
            string Extension = new FileInfo(FileName).Extension.ToLowerInvariant();

            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.PrintDetails = true;
            DataView.OptionsPrint.PrintPreview = true;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            // BestFitColumns sizes columns to their content, so the exported widths fit the
            // values.
            DataView.BestFitColumns();

            // TextExportMode ends up as Value, so cells are exported as raw values with Excel
            // number formats rather than as display text.
            DevExpress.XtraPrinting.XlsxExportOptions XLSxOptions = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            XLSxOptions.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;
            XLSxOptions.TextExportMode = DevExpress.XtraPrinting.TextExportMode.Value;

            switch (Extension)
            {
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName, XLSxOptions);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
            }

            // File.Exists is the only check that the save worked. Saved decides which messages
            // appear below.
            bool Saved = File.Exists(FileName);
            if (Saved)
            {
                try
                {
                    // Process.Start opens the file with the program registered for its extension.
                    // If that fails, a message shows the path instead.
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // FINISHED restores bEnableEvents and the cursor before the closing message, which is
            // shown only when the file was saved.
            CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            if (Saved)
                MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }
    }
}
