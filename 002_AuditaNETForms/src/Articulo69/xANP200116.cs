/*
 * Shows the history rows from each configured company branch's database in a grid grouped by
 * Division and then Empresa. On load, CreateTableSucursales builds an empty branch table and
 * GetEmpresasAuditaNET fills it from EmpresasAuditaNETConfig.xml. For each branch it then builds a
 * connection string from the branch's project, queries the history and merges the result into
 * dtConcentrado, which becomes the grid's data source. A branch with no history gets a zero-valued
 * row from InsertarRegistroVacio. CurrentArticle decides whether the query passes "69" or "69B",
 * and the Exportar ribbon button sends the grid to Excel.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraBars;
using System.IO;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Columns;
using AuditaNET.Properties;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;

namespace AuditaNET.Forms.Articulo69
{
    /// <summary>
    /// The dtSucursales and dtConcentrado fields carry data between the load steps, so
    /// CreateTableSucursales must run before GetEmpresasAuditaNET, which reads and appends to both.
    /// </summary>
    public class xANP200116 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// One row per company/branch pair found in the XML file, with the branch's project id and
        /// division. CreateTableSucursales replaces it with a new, empty table.
        /// </summary>
        DataTable dtSucursales = new DataTable();

        /// <summary>
        /// Starts with no columns and gets its schema from the first table merged into it. Nothing
        /// here clears it, so each call of GetEmpresasAuditaNET appends more rows.
        /// </summary>
        DataTable dtConcentrado = new DataTable();

        /// <summary>
        /// Read only inside Load, so it must be set before the form is shown. Its default is
        /// Articulo69, because that member is 0.
        /// </summary>
        public ArticleType CurrentArticle { get; set; }

        public enum ArticleType
        {
            Articulo69 = 0,
            Articulo69B = 1,
        }

        public xANP200116()
        {
            InitializeComponent();
        }

        #region [eBook Methods]
        /// <summary>
        /// Runs once when the form loads. The grid is bound to the table GetEmpresasAuditaNET
        /// returns, and the groups are expanded only after binding, so every Division and Empresa
        /// group opens already expanded.
        /// </summary>
        private void xANP200116_Load(object sender, EventArgs e)
        {
            ProgramMessageBarStaticItem.Caption = CONFIG.ProjectName;
            CreateTableSucursales();
            DataTable dt = new DataTable();
            dt = CreateTableHistorial();
            dt = GetEmpresasAuditaNET();
            gridControl1.DataSource = dt;

            FormNameBarStaticItem.Caption = this.Name;
            gridView1.ExpandAllGroups();
        }
        #endregion

        #region [Methods]
        /// <summary>
        /// Must run before GetEmpresasAuditaNET, which calls NewRow on this table and writes these
        /// four column names.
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
        /// Builds a new, empty table whose column names match those InsertarRegistroVacio writes
        /// and the grid columns bind to, for example the spelling "TotalVericacion".
        /// </summary>
        public DataTable CreateTableHistorial()
        {
            DataTable dtReturnTable = new DataTable();
            return new DataTable("Historial")
            {
                Columns = {
                                          { "Usuario", typeof(string) },
                                          { "Empresa", typeof(string) },
                                          { "FechaVerificacion", typeof(DateTime) },
                                          { "TotalVericacion", typeof(int) },
                                          { "CantidadEncontrados", typeof(int) },
                                          { "CantidadRFCProveedores", typeof(int) },
                                          { "TotalComprobantesProveedores", typeof(int) },
                                          { "MontoTotalProveedores", typeof(decimal) },
                                          { "CantidadRFCClientes", typeof(int) },
                                          { "TotalComprobantesClientes", typeof(int) },
                                          { "MontoTotalClientes", typeof(decimal) },
                                          { "TotalComprobantes", typeof(int) },
                                          { "MontoTotalFacturas", typeof(decimal) },
                                          { "Message", typeof(string) },
                                          { "Accion", typeof(string) },
                                          { "Division", typeof(string) },
                                       }
            };
        }

        /// <summary>
        /// Works in two passes. It first turns the XML file into branch rows. It then queries each
        /// branch's database and collects the results in dtConcentrado, which it returns in every
        /// case, even after an error.
        /// </summary>
        DataTable GetEmpresasAuditaNET()
        {
            DataSet dsEmpresas;
            DataTable dtReturn = new DataTable();
            string _EmpresasXml = string.Empty;
            try
            {
                // The path depends on the process's current directory, not on where the executable
                // is.
                _EmpresasXml = string.Format(@"{0}\EmpresasAuditaNETConfig.xml", Environment.CurrentDirectory);
                // On first run, writes the default contents from the embedded resource so that
                // ReadXml below has a file to read.
                if (!File.Exists(_EmpresasXml))
                {
                    StreamWriter SW;
                    SW = new StreamWriter(_EmpresasXml);
                    SW.Write(Resources.EmpresasAuditaNETConfig);
                    SW.Close();
                }
                dsEmpresas = new DataSet();
                // DataSet.ReadXml infers one table per nested element. In the inferred schema,
                // child Sucursal rows point to their parent Empresa row through an integer
                // Empresa_Id column, which the loop below compares.
                dsEmpresas.ReadXml(_EmpresasXml);
                DataRow NewRowtemp;
                int Id = 1;
                // Any exception outside the per-branch try below is caught by the outer catch.
                // This includes writing or reading the file, the license lookup and the casts. The
                // method then returns whatever dtConcentrado already holds, and the remaining
                // branches are skipped without any message.
                if (dsEmpresas != null && dsEmpresas.Tables.Count > 0)
                {
                    if (dsEmpresas.Tables.Contains("Empresa"))
                    {
                        foreach (DataRow item in dsEmpresas.Tables["Empresa"].Rows)
                        {
                            NewRowtemp = dtSucursales.NewRow();
                            if (dsEmpresas.Tables["Empresa"].Columns.Contains("Descripcion"))
                            {
                                NewRowtemp["Empresa"] = item["Descripcion"];
                            }
                            // Without a Sucursal table, no row is added for any company.
                            if (dsEmpresas.Tables.Contains("Sucursal") && dsEmpresas.Tables["Sucursal"].Rows.Count > 0)
                            {
                                int formId = (int)item["Empresa_Id"];
                                foreach (DataRow itemSubNode in dsEmpresas.Tables["Sucursal"].Rows)
                                {
                                    // Id above 1 means the current row has already been added, so
                                    // a fresh row is needed. Trace for company 0 with Sucursal
                                    // rows (0),(1),(0): the first row matches and is added (Id
                                    // becomes 2). The second gets a new row that doesn't match and
                                    // is dropped. The third gets a new row that matches and is
                                    // added. That gives two rows. A company with no matching
                                    // branch adds none.
                                    if (Id > 1)
                                    {
                                        NewRowtemp = dtSucursales.NewRow();
                                        NewRowtemp["Empresa"] = item["Descripcion"];
                                    }
                                    if ((int)itemSubNode["Empresa_Id"] == formId)
                                    {
                                        if (dsEmpresas.Tables["Sucursal"].Columns.Contains("Descripcion"))
                                            NewRowtemp["Sucursal"] = itemSubNode["Descripcion"];

                                        if (dsEmpresas.Tables["Sucursal"].Columns.Contains("Proyecto"))
                                        {
                                            NewRowtemp["IdProyect"] = itemSubNode["Proyecto"];
                                        }
                                        if (dsEmpresas.Tables["Sucursal"].Columns.Contains("Division"))
                                        {
                                            NewRowtemp["Division"] = itemSubNode["Division"];
                                        }
                                        dtSucursales.Rows.Add(NewRowtemp);
                                        Id++;
                                    }
                                }
                                // Reset so that the next company reuses the row created for it at
                                // the top of the outer loop.
                                Id = 1;
                            }
                        }
                    }

                    #region [Method for Search in Database AuditNET]
                    CLS_HistorialVerificacionArticulo69BAL CLS_HistorialVerificacionArticulo69BAL = new CLS_HistorialVerificacionArticulo69BAL();
                    string connectionString = string.Empty;

                    if (dtSucursales != null && dtSucursales.Rows.Count > 0)
                    {
                        foreach (DataRow item in dtSucursales.Rows)
                        {
                            // A new proxy is created and activated for every branch. GetProject
                            // turns the branch's IdProyect into the server, database and
                            // credentials placed in the connection string.
                            LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy ServiceSAT = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                            ServiceSAT.LicenseServiceActive();
                            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProyectSAT = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                            // Throws if IdProyect is DBNull, which happens when the XML has no
                            // Proyecto column. The outer catch then ends the whole load.
                            int ProyectId = (int)item["IdProyect"];
                            ProyectSAT = ServiceSAT.GetProject(ProyectId);
                            connectionString = string.Format(@"Server={0};Database={1};User Id={2};Password={3};", ProyectSAT.EbookServer, ProyectSAT.EbookDatabase, ProyectSAT.EbookUser, ProyectSAT.EbookPassword);

                            try
                            {
                                // Any value other than Articulo69 queries with "69B".
                                if (CurrentArticle == ArticleType.Articulo69)
                                    dtReturn = CLS_HistorialVerificacionArticulo69BAL.GetHistorialSucursales(connectionString, item["Empresa"].ToString(), item["Division"].ToString(), "69");
                                else
                                    dtReturn = CLS_HistorialVerificacionArticulo69BAL.GetHistorialSucursales(connectionString, item["Empresa"].ToString(), item["Division"].ToString(), "69B");
                                // The first merge adds the result's columns to dtConcentrado. A
                                // result with columns but zero rows still adds the schema that
                                // InsertarRegistroVacio needs.
                                dtConcentrado.Merge(dtReturn);
                                if (dtReturn == null || dtReturn.Rows.Count == 0)
                                {
                                    InsertarRegistroVacio(item["Empresa"].ToString(), item["Division"].ToString());
                                }

                            }
                            catch (Exception ex)
                            {
                                // Errors for one branch are shown, and the loop continues with the
                                // next branch.
                                MessageBox.Show(string.Format("Error al consultar el historial de {0} ({1}): {2}", item["Empresa"], item["Division"], ex.Message));
                            }
                        }
                    }
                    #endregion
                }
                else
                {
                    // Reached when ReadXml produced no tables. The configuration form opens
                    // modally, but nothing reloads afterwards, so the grid stays empty until the
                    // form is opened again.
                    if (MessageBox.Show("El archivo EmpresasAuditaNETConfig.xml no tiene registros.¿Desea Configurar el archivo XML?",
                        "Error de Lectura", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        xANP200113 form = new xANP200113();
                        form.ShowDialog();
                    }
                }
            }
            catch (Exception)
            {
                return dtConcentrado;
            }
            return dtConcentrado;
        }

        /// <summary>
        /// Adds a placeholder row so that a branch with no history still appears in its
        /// Division/Empresa group. It writes by column name, so dtConcentrado must already have
        /// these columns from an earlier Merge. FechaVerificacion is left as DBNull.
        /// </summary>
        void InsertarRegistroVacio(string empresa, string division)
        {
            DataRow dtRow = dtConcentrado.NewRow();

            dtRow["Usuario"] = "";
            dtRow["Empresa"] = empresa;
            dtRow["TotalVericacion"] = 0;
            dtRow["CantidadEncontrados"] = 0;
            dtRow["CantidadRFCProveedores"] = 0;
            dtRow["TotalComprobantesProveedores"] = 0;
            dtRow["MontoTotalProveedores"] = 0;
            dtRow["CantidadRFCClientes"] = 0;
            dtRow["TotalComprobantesClientes"] = 0;
            dtRow["MontoTotalClientes"] = 0;
            dtRow["TotalComprobantes"] = 0;
            dtRow["MontoTotalFacturas"] = 0;
            dtRow["Message"] = "";
            dtRow["Accion"] = "";
            dtRow["Division"] = division;
            dtConcentrado.Rows.Add(dtRow);

        }
        #endregion

        #region [Event Methods]
        /// <summary>
        /// Any exception from the export is shown in a message box prefixed with the handler name,
        /// and the form stays open.
        /// </summary>
        private void barButtonItemExportar_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(gridControl1);
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("bbtnExportar_ItemClick: {0}", ex.Message));
            }
        }
        #endregion

        #region [MicrosoftCode]
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only when disposing is true, and base.Dispose
            // always runs last.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region [Windows Form Designer generated code]

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP200116));
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.Usuario = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Accion = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Message = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaVerificacion = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Empresa = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalVerificacion = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CantidadEncontrados = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalComprobantes = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontoTotalComprobantes = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CantidadRFCProveedores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalComprobantesProveedores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontoTotalProveedores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CantidadRFCClientes = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalComprobantesClientes = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontoTotalClientes = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Division = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Herramientas = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItemExportar = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImage = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            // 
            // 
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItemExportar});
            this.RibbonControl.LargeImages = this.LargeImage;
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.Herramientas});
            this.RibbonControl.Size = new System.Drawing.Size(1106, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1106, 390);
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
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControl1.Location = new System.Drawing.Point(0, 0);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.MenuManager = this.RibbonControl;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(1106, 390);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.Usuario,
            this.Accion,
            this.Message,
            this.FechaVerificacion,
            this.Empresa,
            this.TotalVerificacion,
            this.CantidadEncontrados,
            this.TotalComprobantes,
            this.MontoTotalComprobantes,
            this.CantidadRFCProveedores,
            this.TotalComprobantesProveedores,
            this.MontoTotalProveedores,
            this.CantidadRFCClientes,
            this.TotalComprobantesClientes,
            this.MontoTotalClientes,
            this.Division});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.GroupCount = 2;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.Division, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.Empresa, DevExpress.Data.ColumnSortOrder.Ascending)});
            // 
            // Usuario
            // 
            this.Usuario.Caption = "Usuario";
            this.Usuario.FieldName = "USUARIO";
            this.Usuario.Name = "Usuario";
            this.Usuario.OptionsColumn.AllowEdit = false;
            this.Usuario.OptionsColumn.ReadOnly = true;
            this.Usuario.Visible = true;
            this.Usuario.VisibleIndex = 0;
            this.Usuario.Width = 100;
            // 
            // Accion
            // 
            this.Accion.Caption = "Acción";
            this.Accion.FieldName = "Accion";
            this.Accion.Name = "Accion";
            this.Accion.OptionsColumn.AllowEdit = false;
            this.Accion.OptionsColumn.ReadOnly = true;
            this.Accion.Visible = true;
            this.Accion.VisibleIndex = 1;
            this.Accion.Width = 100;
            // 
            // Message
            // 
            this.Message.Caption = "Mensage";
            this.Message.FieldName = "Message";
            this.Message.Name = "Message";
            this.Message.OptionsColumn.AllowEdit = false;
            this.Message.OptionsColumn.ReadOnly = true;
            this.Message.Visible = true;
            this.Message.VisibleIndex = 2;
            this.Message.Width = 100;
            // 
            // FechaVerificacion
            // 
            this.FechaVerificacion.Caption = "Fecha Verificación";
            this.FechaVerificacion.DisplayFormat.FormatString = "yyyy-MM-dd h:mm:ss tt";
            this.FechaVerificacion.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaVerificacion.FieldName = "FechaVerificacion";
            this.FechaVerificacion.Name = "FechaVerificacion";
            this.FechaVerificacion.OptionsColumn.AllowEdit = false;
            this.FechaVerificacion.OptionsColumn.ReadOnly = true;
            this.FechaVerificacion.Visible = true;
            this.FechaVerificacion.VisibleIndex = 3;
            this.FechaVerificacion.Width = 150;
            // 
            // Empresa
            // 
            this.Empresa.Caption = "Empresa";
            this.Empresa.FieldName = "Empresa";
            this.Empresa.Name = "Empresa";
            this.Empresa.Visible = true;
            this.Empresa.VisibleIndex = 4;
            this.Empresa.Width = 150;
            // 
            // TotalVerificacion
            // 
            this.TotalVerificacion.Caption = "Total Verificación";
            this.TotalVerificacion.FieldName = "TotalVericacion";
            this.TotalVerificacion.Name = "TotalVerificacion";
            this.TotalVerificacion.OptionsColumn.AllowEdit = false;
            this.TotalVerificacion.OptionsColumn.ReadOnly = true;
            this.TotalVerificacion.Visible = true;
            this.TotalVerificacion.VisibleIndex = 4;
            this.TotalVerificacion.Width = 100;
            // 
            // CantidadEncontrados
            // 
            this.CantidadEncontrados.Caption = "Total Encontrados";
            this.CantidadEncontrados.FieldName = "CantidadEncontrados";
            this.CantidadEncontrados.Name = "CantidadEncontrados";
            this.CantidadEncontrados.OptionsColumn.AllowEdit = false;
            this.CantidadEncontrados.OptionsColumn.ReadOnly = true;
            this.CantidadEncontrados.Visible = true;
            this.CantidadEncontrados.VisibleIndex = 5;
            this.CantidadEncontrados.Width = 100;
            // 
            // TotalComprobantes
            // 
            this.TotalComprobantes.Caption = "Total Comprobantes";
            this.TotalComprobantes.FieldName = "TotalComprobantes";
            this.TotalComprobantes.Name = "TotalComprobantes";
            this.TotalComprobantes.OptionsColumn.AllowEdit = false;
            this.TotalComprobantes.OptionsColumn.ReadOnly = true;
            this.TotalComprobantes.Visible = true;
            this.TotalComprobantes.VisibleIndex = 6;
            this.TotalComprobantes.Width = 120;
            // 
            // MontoTotalComprobantes
            // 
            this.MontoTotalComprobantes.Caption = "MontoTotalComprobantes";
            this.MontoTotalComprobantes.DisplayFormat.FormatString = "N2";
            this.MontoTotalComprobantes.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoTotalComprobantes.FieldName = "MontoTotalFacturas";
            this.MontoTotalComprobantes.Name = "MontoTotalComprobantes";
            this.MontoTotalComprobantes.OptionsColumn.AllowEdit = false;
            this.MontoTotalComprobantes.OptionsColumn.ReadOnly = true;
            this.MontoTotalComprobantes.Visible = true;
            this.MontoTotalComprobantes.VisibleIndex = 7;
            this.MontoTotalComprobantes.Width = 150;
            // 
            // CantidadRFCProveedores
            // 
            this.CantidadRFCProveedores.Caption = "ProveedoresEncontrados";
            this.CantidadRFCProveedores.FieldName = "CantidadRFCProveedores";
            this.CantidadRFCProveedores.Name = "CantidadRFCProveedores";
            this.CantidadRFCProveedores.OptionsColumn.AllowEdit = false;
            this.CantidadRFCProveedores.OptionsColumn.ReadOnly = true;
            this.CantidadRFCProveedores.Visible = true;
            this.CantidadRFCProveedores.VisibleIndex = 8;
            this.CantidadRFCProveedores.Width = 130;
            // 
            // TotalComprobantesProveedores
            // 
            this.TotalComprobantesProveedores.Caption = "TotalComprobantesProveedores";
            this.TotalComprobantesProveedores.FieldName = "TotalComprobantesProveedores";
            this.TotalComprobantesProveedores.Name = "TotalComprobantesProveedores";
            this.TotalComprobantesProveedores.OptionsColumn.AllowEdit = false;
            this.TotalComprobantesProveedores.OptionsColumn.ReadOnly = true;
            this.TotalComprobantesProveedores.Visible = true;
            this.TotalComprobantesProveedores.VisibleIndex = 9;
            this.TotalComprobantesProveedores.Width = 170;
            // 
            // MontoTotalProveedores
            // 
            this.MontoTotalProveedores.Caption = "MontoTotalComprobantesProveedores";
            this.MontoTotalProveedores.DisplayFormat.FormatString = "N2";
            this.MontoTotalProveedores.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoTotalProveedores.FieldName = "MontoTotalProveedores";
            this.MontoTotalProveedores.Name = "MontoTotalProveedores";
            this.MontoTotalProveedores.OptionsColumn.AllowEdit = false;
            this.MontoTotalProveedores.OptionsColumn.ReadOnly = true;
            this.MontoTotalProveedores.Visible = true;
            this.MontoTotalProveedores.VisibleIndex = 10;
            this.MontoTotalProveedores.Width = 200;
            // 
            // CantidadRFCClientes
            // 
            this.CantidadRFCClientes.Caption = "ClientesEncontrados";
            this.CantidadRFCClientes.FieldName = "CantidadRFCClientes";
            this.CantidadRFCClientes.Name = "CantidadRFCClientes";
            this.CantidadRFCClientes.OptionsColumn.AllowEdit = false;
            this.CantidadRFCClientes.OptionsColumn.ReadOnly = true;
            this.CantidadRFCClientes.Visible = true;
            this.CantidadRFCClientes.VisibleIndex = 11;
            this.CantidadRFCClientes.Width = 120;
            // 
            // TotalComprobantesClientes
            // 
            this.TotalComprobantesClientes.Caption = "TotalComprobantesClientes";
            this.TotalComprobantesClientes.FieldName = "TotalComprobantesClientes";
            this.TotalComprobantesClientes.Name = "TotalComprobantesClientes";
            this.TotalComprobantesClientes.OptionsColumn.AllowEdit = false;
            this.TotalComprobantesClientes.OptionsColumn.ReadOnly = true;
            this.TotalComprobantesClientes.Visible = true;
            this.TotalComprobantesClientes.VisibleIndex = 12;
            this.TotalComprobantesClientes.Width = 140;
            // 
            // MontoTotalClientes
            // 
            this.MontoTotalClientes.Caption = "MontoTotalComprobantesClientes";
            this.MontoTotalClientes.DisplayFormat.FormatString = "N2";
            this.MontoTotalClientes.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoTotalClientes.FieldName = "MontoTotalClientes";
            this.MontoTotalClientes.Name = "MontoTotalClientes";
            this.MontoTotalClientes.OptionsColumn.AllowEdit = false;
            this.MontoTotalClientes.OptionsColumn.ReadOnly = true;
            this.MontoTotalClientes.Visible = true;
            this.MontoTotalClientes.VisibleIndex = 13;
            this.MontoTotalClientes.Width = 180;
            // 
            // Division
            // 
            this.Division.Caption = "Division";
            this.Division.FieldName = "Division";
            this.Division.Name = "Division";
            this.Division.Visible = true;
            this.Division.VisibleIndex = 15;
            // 
            // Herramientas
            // 
            this.Herramientas.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.Herramientas.Name = "Herramientas";
            this.Herramientas.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItemExportar);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            // 
            // barButtonItemExportar
            // 
            this.barButtonItemExportar.Caption = "Exportar";
            this.barButtonItemExportar.Id = 9;
            this.barButtonItemExportar.ImageOptions.LargeImageIndex = 2;
            this.barButtonItemExportar.Name = "barButtonItemExportar";
            this.barButtonItemExportar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Exportar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Boton para Exportar o Guardar los registros a un archivo de Excel.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "Contoso Sistemas";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.barButtonItemExportar.SuperTip = superToolTip1;
            this.barButtonItemExportar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemExportar_ItemClick);
            // 
            // LargeImage
            // 
            this.LargeImage.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImage.ImageStream")));
            this.LargeImage.Images.SetKeyName(0, "StartProcess.png");
            this.LargeImage.Images.SetKeyName(1, "back.png");
            this.LargeImage.Images.SetKeyName(2, "SpreadSheet.png");
            this.LargeImage.Images.SetKeyName(3, "Logout.png");
            this.LargeImage.Images.SetKeyName(4, "Email Send.png");
            this.LargeImage.Images.SetKeyName(5, "Tech Search.png");
            this.LargeImage.Images.SetKeyName(6, "ExportXML.png");
            this.LargeImage.Images.SetKeyName(7, "PDF.png");
            this.LargeImage.Images.SetKeyName(8, "XML Data 2.png");
            this.LargeImage.Images.SetKeyName(9, "Reports-icon.png");

            // 
            // xANP200116
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1106, 551);
            this.Name = "xANP200116";
            this.Text = "";
            this.Load += new System.EventHandler(this.xANP200116_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        /// <summary>
        /// The grid's columns bind by FieldName, so a FieldName must match the DataTable column
        /// name exactly.
        /// </summary>
        DevExpress.XtraGrid.GridControl gridControl1;
        DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn Usuario;
        private DevExpress.XtraGrid.Columns.GridColumn Accion;
        private DevExpress.XtraGrid.Columns.GridColumn Message;
        private DevExpress.XtraGrid.Columns.GridColumn FechaVerificacion;
        private DevExpress.XtraGrid.Columns.GridColumn TotalVerificacion;
        private DevExpress.XtraGrid.Columns.GridColumn CantidadEncontrados;
        private DevExpress.XtraGrid.Columns.GridColumn TotalComprobantes;
        private DevExpress.XtraGrid.Columns.GridColumn MontoTotalComprobantes;
        private DevExpress.XtraGrid.Columns.GridColumn CantidadRFCProveedores;
        private DevExpress.XtraGrid.Columns.GridColumn TotalComprobantesProveedores;
        private DevExpress.XtraGrid.Columns.GridColumn MontoTotalProveedores;
        private DevExpress.XtraGrid.Columns.GridColumn CantidadRFCClientes;
        private DevExpress.XtraGrid.Columns.GridColumn TotalComprobantesClientes;
        private DevExpress.XtraGrid.Columns.GridColumn MontoTotalClientes;
        private BarButtonItem barButtonItemExportar;
        private DevExpress.XtraBars.Ribbon.RibbonPage Herramientas;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraGrid.Columns.GridColumn Empresa;
        private DevExpress.XtraGrid.Columns.GridColumn Division;
        #endregion

        /// <summary>
        /// Holds the 32×32 ribbon images, and the Exportar button uses index 2.
        /// </summary>
        internal DevExpress.Utils.ImageCollection LargeImage;
    }
}
