/*
 * Shows a DataTable of catalog records in a grid with check marks and, on Save, writes each
 * checked row through a business-layer Save call for clients, suppliers or employees, chosen by
 * the window caption. setDataSource binds the table and creates the check-mark selection that the
 * Save handler later reads, so it must run before Save has anything to import. The third
 * constructor can check every row and set a flag that makes Load press Save itself. The Save
 * handler disables the button and grid, shows a wait form with progress, counts rows that throw,
 * then closes the wait form, reports problems and sets DialogResult.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.Utils;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;

namespace AuditaNET.Forms
{
    public partial class xANC180010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Holds which grid rows are checked; it stays null until setDataSource runs, which is why
        /// the Save handler tests for null before reading SelectedCount.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;
        public LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset BookDataSet{ get; set; }
        /// <summary>
        /// Read only in Load: when it is set and autoImport is not, Load returns OK as the dialog
        /// result without saving anything.
        /// </summary>
        private bool autoImportConstructor;
        /// <summary>
        /// Set from the third constructor; when true, Load runs the Save handler on its own.
        /// </summary>
        private bool autoImport { get; set; }

        #region Constructor

        /// <summary>
        /// Inicializa los componentes de la forma
        /// </summary>
        public xANC180010()
        {
            // Leaves the grid unbound and the selection null, so a later setDataSource call is
            // needed before Save imports anything.
            InitializeComponent();
        }

        /// <summary>
        /// Inicializa los componentes de la forma con un datatable
        /// </summary>
        /// <param name="BookDatatable"></param>
        public xANC180010(DataTable BookDatatable) : this()
        {
            // Chaining to this() first matters because the grid and view exist only after
            // InitializeComponent, and setDataSource binds to them.
            setDataSource(BookDatatable);
        }

        /// <summary>
        /// Inicializa los componentes de la forma con un datatable, y un parámetro de importacion automatica
        /// </summary>
        /// <param name="BookDatatable">DataTable</param>
        /// <param name="import">Boolean</param>
        public xANC180010(DataTable Bookdatatable, bool import) : this(Bookdatatable)
        {
            this.autoImport = true;
            this.autoImport = import;
            if (autoImport)
            {
                // Checking all rows works here because the chained constructor already created the
                // selection; with it, the automatic Save in Load imports the whole table rather
                // than nothing.
                TempGridCheckMarkSelection.SelectAll();
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Establece la fuente de datos de la forma
        /// </summary>
        /// <param name="BookDataTable"></param>
        public void setDataSource(DataTable BookDataTable)
        {
            this.gridControl1.DataSource = BookDataTable;
            // A new selection object is built on every call, and the Save handler reads only the
            // newest one, so checks made on an earlier one are not seen.
            this.TempGridCheckMarkSelection = new GridCheckMarksSelection(this.gridView1);
        }

        #endregion

        #region Events
        /// <summary>
        /// Evento Load de la forma, asigna y valida parámetros.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void xANC180010_Load(object sender, EventArgs e)
        {
            // bEnableEvents comes from the base form; clearing it while the body runs and setting
            // it back at the end keeps this body from running again while it is in progress.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                FormNameBarStaticItem.Caption = this.Name;
                if (autoImport)
                {
                    // Load raises the same Save handler a user click would. That handler sets
                    // DialogResult (OK, or Cancel when the import failed), which closes the window
                    // when it is shown as a dialog, so automatic import opens, saves and closes.
                    this.SavebarButtonItem.PerformClick();
                }
                else if (autoImportConstructor){
                    this.DialogResult = System.Windows.Forms.DialogResult.OK;
                }
                bEnableEvents = true;
            }
        }
        /// <summary>
        /// Evento Click del botón Guardar, guarda los registros seleccionados en la clase correspondiente 
        /// al libro de catálogos (empleados, proveedores, clientes)
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">ItemClickEventArgs</param>
        private void SavebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // failedRows counts records whose own save threw; importError holds a failure outside
            // the per-row loops. Example: 5 checked rows with 2 throwing leave failedRows at 2, a
            // warning, and DialogResult OK.
            int failedRows = 0;
            Exception importError = null;
            try
            {
                // Disabling the button and grid first matters because DoEvents below processes
                // queued input; without it a second click could start a nested import or change
                // check marks mid-loop.
                SavebarButtonItem.Enabled = false;
                gridControl1.Enabled = false;
                // With no selection object or nothing checked, nothing is saved and control falls
                // through to the end, which sets DialogResult to OK.
                if (this.TempGridCheckMarkSelection!=null && this.TempGridCheckMarkSelection.SelectedCount > 0) {
                    // The caption picks the catalog with an ordinal, case-sensitive match; any
                    // caption other than the two tested here, including the designer default,
                    // takes the employee path.
                    if (String.Equals(this.Text, "Clientes"))
                    {
                        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client BAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.Client();
                        // The wait form is shown only if not already visible, so one that is
                        // already open is reused rather than opened twice.
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }
                        this.splashScreenManager1.SetWaitFormCaption("Importando Clientes.");
                        // SelectedCount is read on every pass; i is a position within the
                        // selection, not a row index in the table.
                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            try
                            {
                                // Example: the third of 40 checked rows shows "3 de 40".
                                this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                // DoEvents lets the wait form repaint between saves, since the
                                // whole loop runs on the UI thread.
                                System.Windows.Forms.Application.DoEvents();
                                CLS_ClientInfo ClientInfo = new CLS_ClientInfo();
                                // If the selected item is not a DataRowView, the as cast yields
                                // null and reading Row throws; the inner catch then counts that
                                // row as failed and the loop goes on.
                                DataRow row = (this.TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row;
                                // A missing column makes the indexer throw and fails only this
                                // row; a DBNull value becomes an empty string through ToString.
                                ClientInfo.Referencia = row["Referencia"].ToString();
                                ClientInfo.RFC = row["RFC"].ToString();
                                ClientInfo.RazonSocial = row["RazonSocial"].ToString();
                                // The commercial name is not read from the table; it is copied
                                // from the business name.
                                ClientInfo.NombreComercial = ClientInfo.RazonSocial;
                                ClientInfo.Calle = row["Calle"].ToString();
                                ClientInfo.NoExterior = row["NoExterior"].ToString();
                                ClientInfo.NoInterior = row["NoInterior"].ToString();
                                ClientInfo.Colonia = row["Colonia"].ToString();
                                ClientInfo.Localidad = row["Localidad"].ToString();
                                ClientInfo.Municipio = row["Municipio"].ToString();
                                ClientInfo.Estado = row["Estado"].ToString();
                                ClientInfo.Pais = row["Pais"].ToString();
                                ClientInfo.CodigoPostal = row["CodigoPostal"].ToString();
                                BAL.Save(ClientInfo);
                            }
                            catch (Exception)
                            {
                                // Catching here keeps one bad record from stopping the rest; only
                                // the count survives, not which rows failed.
                                failedRows++;
                            
                            }
                        }
                        
                    }
                    else if (String.Equals(this.Text, "Proveedores"))
                    {
                        // Same steps as the client branch with a supplier business object and an
                        // identical field mapping.
                        CLS_SupplierBAL BAL = new CLS_SupplierBAL();
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }
                        this.splashScreenManager1.SetWaitFormCaption("Importando Proveedores.");
                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            try
                            {
                                this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                System.Windows.Forms.Application.DoEvents();
                                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo SupplierInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_SupplierInfo();
                                DataRow row = (this.TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row;

                                SupplierInfo.Referencia = row["Referencia"].ToString();
                                SupplierInfo.RFC = row["RFC"].ToString();
                                SupplierInfo.RazonSocial = row["RazonSocial"].ToString();
                                SupplierInfo.NombreComercial = SupplierInfo.RazonSocial;
                                SupplierInfo.Calle = row["Calle"].ToString();
                                SupplierInfo.NoExterior = row["NoExterior"].ToString();
                                SupplierInfo.NoInterior = row["NoInterior"].ToString();
                                SupplierInfo.Colonia = row["Colonia"].ToString();
                                SupplierInfo.Localidad = row["Localidad"].ToString();
                                SupplierInfo.Municipio = row["Municipio"].ToString();
                                SupplierInfo.Estado = row["Estado"].ToString();
                                SupplierInfo.Pais = row["Pais"].ToString();
                                SupplierInfo.CodigoPostal = row["CodigoPostal"].ToString();
                                BAL.Save(SupplierInfo);
                            }
                            catch (Exception)
                            {
                                failedRows++;
                            
                            }
                        }
                        
                    }
                    else
                    {
                        // Employee rows are read from columns beyond the twelve the designer grid
                        // defines, so the bound table must carry them or each row throws and is
                        // counted as failed.
                        CLS_EmployeeBAL BAL = new CLS_EmployeeBAL();

                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }
                        this.splashScreenManager1.SetWaitFormCaption("Importando Trabajadores.");
                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            try
                            {
                                this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                System.Windows.Forms.Application.DoEvents();
                                LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo EmployeeInfo = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_EmployeeInfo();
                                DataRow row = (this.TempGridCheckMarkSelection.GetSelectedRow(i) as DataRowView).Row;

                                // For string fields, a DBNull value ends up as an empty string
                                // through ToString.
                                EmployeeInfo.RFC = row["RFC"] != null ? row["RFC"].ToString() : String.Empty;
                                EmployeeInfo.Nombre = row["Nombre"] != null ? row["Nombre"].ToString() : String.Empty;
                                EmployeeInfo.Curp = row["Curp"] != null ? row["Curp"].ToString() : String.Empty;
                                EmployeeInfo.NumEmpleado = row["NumEmpleado"] != null ? row["NumEmpleado"].ToString() : String.Empty;
                                EmployeeInfo.Departamento = row["Departamento"] != null ? row["Departamento"].ToString() : String.Empty;
                                EmployeeInfo.Puesto = row["Puesto"] != null ? row["Puesto"].ToString() : String.Empty;
                                EmployeeInfo.Antiguedad = row["Antiguedad"] != null ? row["Antiguedad"].ToString() : String.Empty;
                                EmployeeInfo.NumSeguridadSocial = row["NumSeguridadSocial"] != null ? row["NumSeguridadSocial"].ToString() : String.Empty;
                                EmployeeInfo.RiesgoPuesto = row["RiesgoPuesto"] != null ? row["RiesgoPuesto"].ToString() : String.Empty;
                                EmployeeInfo.TipoRegimen = row["TipoRegimen"] != null ? row["TipoRegimen"].ToString() : String.Empty;
                                EmployeeInfo.TipoJornada = row["TipoJornada"] != null ? row["TipoJornada"].ToString() : String.Empty;
                                EmployeeInfo.TipoContrato = row["TipoContrato"] != null ? row["TipoContrato"].ToString() : String.Empty;
                                EmployeeInfo.Sindicalizado = row["Sindicalizado"] != null ? row["Sindicalizado"].ToString() : String.Empty;
                                // The date and the two salary fields are converted, so DBNull is
                                // tested separately: DBNull gives the fixed fallback date, while a
                                // value Convert cannot parse throws and fails the row.
                                EmployeeInfo.FechaInicioRelLaboral = row["FechaInicioRelLaboral"] != null && row["FechaInicioRelLaboral"] != DBNull.Value ? Convert.ToDateTime(row["FechaInicioRelLaboral"]) : new DateTime(1953, 1, 1);
                                EmployeeInfo.PeriodicidadPago = row["PeriodicidadPago"] != null ? row["PeriodicidadPago"].ToString() : String.Empty;
                                // Example: DBNull gives 0.0m; a string such as "1500.50" is parsed
                                // by Convert.ToDecimal using the current culture.
                                EmployeeInfo.SalarioBaseCotApor = row["SalarioBaseCotApor"] != null && row["SalarioBaseCotApor"] != DBNull.Value ? Convert.ToDecimal(row["SalarioBaseCotApor"]) : 0.0m;
                                EmployeeInfo.SalarioDiarioIntegrado = row["SalarioDiarioIntegrado"] != null && row["SalarioDiarioIntegrado"] != DBNull.Value ? Convert.ToDecimal(row["SalarioDiarioIntegrado"]) : 0.0m;
                                EmployeeInfo.CuentaBancaria = row["CuentaBancaria"] != null ? row["CuentaBancaria"].ToString() : String.Empty;
                                EmployeeInfo.Banco = row["Banco"] != null ? row["Banco"].ToString() : String.Empty;
                                EmployeeInfo.ClaveEntFed = row["ClaveEntFed"] != null ? row["ClaveEntFed"].ToString() : String.Empty;
                                BAL.Save(EmployeeInfo);
                            }
                            catch (Exception)
                            {
                                failedRows++;

                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Reaching here means a failure outside the per-row try blocks, such as creating
                // the business object or driving the wait form; it skips the remaining rows.
                importError = ex;
             
            }
            
            // Because the catch above takes every exception, this cleanup runs on success and
            // failure alike, closing the wait form and re-enabling the controls before any message
            // box appears.
            if(this.splashScreenManager1.IsSplashFormVisible)
            {
                this.splashScreenManager1.CloseWaitForm();
            }
            SavebarButtonItem.Enabled = true;
            gridControl1.Enabled = true;
            if (importError != null)
            {
                MessageBox.Show(String.Format("No se pudo completar la importación: {0}", importError.Message), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // A whole-import failure returns Cancel, so a caller showing this as a dialog can
                // tell it apart from a run where only some rows failed.
                this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
                return;
            }
            if (failedRows > 0)
            {
                MessageBox.Show(String.Format("{0} registro(s) no se pudieron importar.", failedRows), this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            // The caller gets OK when the import ran; rows that failed are reported to the user above.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }
        #endregion
    }
}
