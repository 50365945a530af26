/*
 * Shows a payment reconciliation grid that lines up ledger records, SAT records, vendor data and
 * contact data per payment, and lets the user pick rows, notification flags and message templates
 * on it. Everything goes through one grid view. Load reads error margins from configuration and
 * sets up check-box row selection. The cell-style and editor handlers then colour status cells and
 * decide which Notificar cells may be edited. The check-box handlers copy a change to every row
 * that shares the focused row's DoctodePago39. The ribbon buttons export the grid to .xlsx or
 * start sending notifications, and most handlers call PostEditor first so that a pending cell edit
 * is committed before values are read.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.WinForms.Common;


namespace AuditaNET.Forms.Paper {
    public partial class xANP100017 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm {
        #region PaperReconciliationForm
        #region Propiedades
        /// <summary>
        /// Check-mark selection helper bound to ReporteComparativogridView; it is created in Load,
        /// so it is null until the form has loaded.
        /// </summary>
        private LORVAVEX.MINETRA.WinForms.Common.GridCheckMarksSelection TempGridCheckMarkSelection;
        private Microsoft.Office.Interop.Excel.Range range;
        /// <summary>
        /// Invoice-level tolerance, copied from MargenErrorDocto of the general paper configuration
        /// during Load; it stays 0 until then.
        /// </summary>
        private decimal MargenErrorFactura;
        /// <summary>
        /// Payment-level tolerance, copied from MargenError of the same configuration record during
        /// Load.
        /// </summary>
        private decimal MargenErrorPago;
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.BarButtonItem ExportarBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        public DevExpress.XtraBars.BarButtonItem NotificarBarButtonItem;
        private DevExpress.XtraBars.BarSubItem NotificacionesbarSubItem;
        private DevExpress.XtraBars.BarListItem barListItem1;
        private DevExpress.XtraBars.BarListItem barListItem2;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup NotificaionribbonPageGroup;
        private DevExpress.XtraBars.BarSubItem PlantillasbarSubItem;
        private DevExpress.XtraBars.BarButtonItem Plantilla01barButtonIte;
        private DevExpress.XtraBars.BarButtonItem Plantilla02barButtonItem;
        private DevExpress.XtraBars.BarButtonItem Plantilla03barButtonItem;
        private DevExpress.XtraBars.BarButtonItem Plantilla04barButtonItem;
        private DevExpress.XtraBars.BarButtonItem Plantlla05barButtonItem;
        private DevExpress.XtraBars.BarButtonItem Plantilla06barButtonItem;
        private DevExpress.XtraBars.BarButtonItem MarcarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DesmarcarbarButtonItem;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        public DevExpress.XtraGrid.GridControl gridControl1;
        public DevExpress.XtraGrid.Views.Grid.GridView ReporteComparativogridView;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn CompanyCode;
        private DevExpress.XtraGrid.Columns.GridColumn ProfitCenter;
        private DevExpress.XtraGrid.Columns.GridColumn NumeroProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn RFCProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn Nombre;
        private DevExpress.XtraGrid.Columns.GridColumn DoctoRegistro;
        private DevExpress.XtraGrid.Columns.GridColumn FechaRegistro;
        private DevExpress.XtraGrid.Columns.GridColumn Monto;
        private DevExpress.XtraGrid.Columns.GridColumn Moneda;
        private DevExpress.XtraGrid.Columns.GridColumn MontoML;
        private DevExpress.XtraGrid.Columns.GridColumn UUID;
        private DevExpress.XtraGrid.Columns.GridColumn Factura;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPago;
        private DevExpress.XtraGrid.Columns.GridColumn DoctodePago39;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoFactura;
        private DevExpress.XtraGrid.Columns.GridColumn MontoMN;
        private DevExpress.XtraGrid.Columns.GridColumn TipodeCambio;
        private DevExpress.XtraGrid.Columns.GridColumn SATFolioFactura;
        private DevExpress.XtraGrid.Columns.GridColumn SATUUIDCompl;
        private DevExpress.XtraGrid.Columns.GridColumn SATEmitido;
        private DevExpress.XtraGrid.Columns.GridColumn SATFechaEmisor;
        private DevExpress.XtraGrid.Columns.GridColumn SATRFCEmisor;
        private DevExpress.XtraGrid.Columns.GridColumn SATNombreEmisor;
        private DevExpress.XtraGrid.Columns.GridColumn SATRFCReceptor;
        private DevExpress.XtraGrid.Columns.GridColumn SATMoneda;
        private DevExpress.XtraGrid.Columns.GridColumn SATMonto;
        private DevExpress.XtraGrid.Columns.GridColumn SATUUIDFactura;
        private DevExpress.XtraGrid.Columns.GridColumn SATReferencia;
        private DevExpress.XtraGrid.Columns.GridColumn CCNivelEscalacion;
        private DevExpress.XtraGrid.Columns.GridColumn CCCompanyCode;
        private DevExpress.XtraGrid.Columns.GridColumn CCPlanta;
        private DevExpress.XtraGrid.Columns.GridColumn CCNombreContacto;
        private DevExpress.XtraGrid.Columns.GridColumn CCTel1;
        private DevExpress.XtraGrid.Columns.GridColumn CCCorreo;
        private DevExpress.XtraGrid.Columns.GridColumn PVNumeroVendor;
        private DevExpress.XtraGrid.Columns.GridColumn PVPais;
        private DevExpress.XtraGrid.Columns.GridColumn PVNombreProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn PVNombreProveedor2;
        private DevExpress.XtraGrid.Columns.GridColumn PVCiudad;
        private DevExpress.XtraGrid.Columns.GridColumn PVCodigoPostal;
        private DevExpress.XtraGrid.Columns.GridColumn PVStreet;
        private DevExpress.XtraGrid.Columns.GridColumn PVTaxNumber1;
        private DevExpress.XtraGrid.Columns.GridColumn PVTaxNumber2;
        private DevExpress.XtraGrid.Columns.GridColumn PVTelefono1;
        private DevExpress.XtraGrid.Columns.GridColumn PVVATRegNo;
        private DevExpress.XtraGrid.Columns.GridColumn PVCorreo;
        private DevExpress.XtraGrid.Columns.GridColumn Vencimiento;
        private DevExpress.XtraGrid.Columns.GridColumn SAP;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn SAT;
        private DevExpress.XtraGrid.Columns.GridColumn StatusP;
        private DevExpress.XtraGrid.Columns.GridColumn ValidarMonto;
        private DevExpress.XtraGrid.Columns.GridColumn Notificar;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla1;
        public DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla1repositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla2;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla2repositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla3;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla3repositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla4;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla4repositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla5;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla5repositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn Plantilla6;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla6repositoryItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn ListaCorreos;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox NivelEscalacionrepositoryItemComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox EscalaEnviorepositoryItemComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox3;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn SATMontoFactura;
        private DevExpress.XtraGrid.Columns.GridColumn Dif_Factura;
        private DevExpress.XtraGrid.Columns.GridColumn Dif_Pago;
        private DevExpress.XtraGrid.Columns.GridColumn NodosPago;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnCantidad;
        private DevExpress.XtraBars.BarButtonItem barButtonItemResumen;
        private DevExpress.XtraGrid.Columns.GridColumn ErroresgridColumn;
        private DevExpress.XtraBars.BarButtonItem barButtonItemPreview;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoDePagoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CategoriagridColumn;
        private DevExpress.XtraBars.BarButtonItem barButtonItemExportar2;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraGrid.Columns.GridColumn Dif_SAT;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioSAT;
        /// <summary>
        /// Must be assigned before the form loads, because Load reads IsSplashFormVisible on it
        /// straight away.
        /// </summary>
        public SplashScreenManager SP { get; set; }
        /// <summary>
        /// Result table exposed publicly; nothing in this class reads or assigns it.
        /// </summary>
        public DataTable Dt_Res { get; set; }
        /// <summary>
        /// Starts empty; no code in this class changes it.
        /// </summary>
        public string ListaProveedores = string.Empty;
        /// <summary>
        /// Seven entries: a prompt text in position 0 followed by six labels numbered T1 to T6.
        /// </summary>
        private string[] TipoCorreo 
            = new string[] { "Seleccionar Correo",
                "Correo T1",
                "Correo T2",
                "Correo T3",
                "Correo T4",
                "Correo T5",
                "Correo T6"};
        #endregion
        #region Constructor        
        /// <summary>
        /// Public working tables, each created empty when the form is constructed so callers can
        /// fill them before or after Load.
        /// </summary>
        public DataTable dt = new DataTable();
        public DataTable dt_Errores = new DataTable();
        public DataTable dt_grid = new DataTable();
        public DataTable dt_Aux = new DataTable();
        /// <summary>
        /// Sixteen ledger-side field names, grouped so the set of columns can be handled as one
        /// block.
        /// </summary>
        private string[] ColumnasSAP = new string[] { "CompanyCode",
    "ProfitCenter",
    "NumeroProveedor",
    "NombreDoctoRegistro",
    "RFCProveedor",
    "UUID",
    "FechaRegistro",
    "Monto",
    "Moneda",
    "Factura",
    "FechaPago",
    "DoctodePago39",
    "MontoPagoFactura",
    "MontoML",
    "MontoMN",
    "TipodeCambio"};
        /// <summary>
        /// Eleven SAT-side field names; each starts with the SAT prefix used by the matching grid
        /// columns.
        /// </summary>
        string[] ColumnasSAT = new string[] { "SATFolioFactura",
                "SATUUIDCompl",
                "SATEmitido",
                "SATFechaEmisor",
                "SATRFCEmisor",
                "SATNombreEmisor",
                "SATRFCReceptor",
                "SATMoneda",
                "SATMonto",
                "SATUUIDFactura",
                "SATReferencia"};
        /// <summary>
        /// Six vendor field names out of the larger set of PV columns declared on the form.
        /// </summary>
        string[] ColumnasProveedor = new string[] { "PVNumeroVendor",
                "PVNombreProveedor",
                "PVCodigoPostal",
                "PVTaxNumber1",
                "PVTelefono1",
                    "PVCorreo"};
        /// <summary>
        /// Five contact field names, matching the CC columns of the grid.
        /// </summary>
        string[] ColumnasContacto = new string[] { "CCCompanyCode",
                "CCPlanta",
                "CCNombreContacto",
                "CCTel1",
                "CCCorreo"};

        /// <summary>
        /// Field names of the status group; StatusP is also the column that the style and editor
        /// handlers test.
        /// </summary>
        string[] ColumnasStatus = new string[] { "B2B", "SAT", "StatusP" };
        /// <summary>
        /// Starts empty and is not changed anywhere in this class.
        /// </summary>
        private string CadenaCopiada = string.Empty;

        /// <summary>
        /// Only builds the designer controls; configuration, temp tables and grid selection are set
        /// up later in Load.
        /// </summary>
        public xANP100017() {
            InitializeComponent();
        }
        #endregion
        #region Evento Load
        private void xANP100017_Load(object sender, EventArgs e) {

            //Cerrar el SP  y en cargar Vista
            if (SP.IsSplashFormVisible) { SP.CloseWaitForm(); this.Cursor = Cursors.Default; }


            // Event handling is switched on only once loading has begun.
            bEnableEvents = true;
            this.Cursor = Cursors.Default;

            //consultar datos desde base de datos
            CLS_ConfPaper_BAL Conf_BAL = new CLS_ConfPaper_BAL();
            CLS_ConfPaper_Info Conf_Info = new CLS_ConfPaper_Info();
            // The configuration returned by the business layer replaces the empty instance created
            // on the line above.
            Conf_Info = Conf_BAL.GetGeneralConfigInfo();
            MargenErrorFactura = Conf_Info.MargenErrorDocto;
            MargenErrorPago = Conf_Info.MargenError;
            // Both temp tables are built after the margins have been read, so any logic in them
            // that uses the margins sees the loaded values.
            CrearTablaTempProveedores();
            CrearTablaErrores();

            // The status bar caption shows the form's Name property.
            FormNameBarStaticItem.Caption = this.Name;// nombre del formulario

            // The selection helper must be attached before the multi-select options are set, so
            // that both work on the same view.
            TempGridCheckMarkSelection = new GridCheckMarksSelection(ReporteComparativogridView);
            ReporteComparativogridView.OptionsSelection.MultiSelect = true;
            // CheckBoxRowSelect only takes effect while MultiSelect is true, which is why
            // MultiSelect is set first.
            ReporteComparativogridView.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect;
            // Clipboard copies hold only cell values, with no header row.
            ReporteComparativogridView.OptionsBehavior.CopyToClipboardWithColumnHeaders = false;
        }
        #endregion
        #region Evento toolbar      
        /// <summary>
        /// Runs for every cell the grid paints. Only the StatusP and ValidarMonto columns are
        /// styled: "V" turns green and "R" turns red, and any other value keeps the default style.
        /// </summary>
        private void ReporteComparativogridView_RowCellStyle(object sender, RowCellStyleEventArgs e) {
            //cambiar color de celda stasusPago
            ReporteComparativogridView.PostEditor();
            GridView gridView = sender as GridView;
            if (e.Column.FieldName == "StatusP") {
                object fi = ReporteComparativogridView.GetRowCellValue(e.RowHandle, gridView.Columns["StatusP"]);
                string cellValue = fi.ToString();

                if (cellValue == "V") {
                    ValidarStatusColores(e, System.Drawing.Color.Green);
                }
                if (cellValue == "R") {
                    ValidarStatusColores(e, System.Drawing.Color.Red);
                }
            }
            if (e.Column.FieldName == "ValidarMonto") {
                object fi = ReporteComparativogridView.GetRowCellValue(e.RowHandle, gridView.Columns["ValidarMonto"]);
                string cellValue = fi.ToString();
                if (cellValue == "V") {
                    ValidarStatusColores(e, System.Drawing.Color.Green);
                }
                if (cellValue == "R") {
                    ValidarStatusColores(e, System.Drawing.Color.Red);
                }

            }

        }

        /// <summary>
        /// Stops the Notificar check box from opening on a row whose StatusP is "V" while the box
        /// is unchecked. For example, Notificar False with StatusP "V" is cancelled, Notificar True
        /// with "V" can still be unchecked, and an "R" row is always editable. A "V" row can still
        /// be switched on indirectly when another row of the same payment is toggled.
        /// </summary>
        private void gridView1_ShowingEditor(object sender, System.ComponentModel.CancelEventArgs e) {
            ReporteComparativogridView.PostEditor();

            GridView view = sender as GridView;
            GridColumn c = view.Columns["Notificar"];
            GridColumn B = view.Columns["StatusP"];
            string estatus = string.Empty;
            bool cancel = false;

            // Editors of other columns are never cancelled here.
            if (view.FocusedColumn.FieldName == "Notificar") {
                object fi = view.GetRowCellValue(view.FocusedRowHandle, c);
                string cellValue = fi.ToString();
                estatus = view.GetRowCellValue(view.FocusedRowHandle, B).ToString();
                if (cellValue == "False" && estatus == "V") {
                    cancel = true;
                }
                // e.Cancel is set only for the Notificar column, so other handlers keep control of
                // every other column.
                e.Cancel = cancel;
            }

        }

        #endregion

        private void ExportarBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            // Creating object of SaveFileDialog class
            using (SaveFileDialog sfd = new SaveFileDialog()) {
                // Defining Filter for SFD
                sfd.Filter = "Excel (2010) (.xlsx)|*.xlsx";

                // Any result other than Cancel, including OK, goes on to the export with the
                // chosen file name.
                if (sfd.ShowDialog() != DialogResult.Cancel) {
                    // The grid view and its control are passed together with a false flag; the
                    // exported content is whatever the view currently shows.
                    ExportToExceltoPdf(sfd.FileName, ReporteComparativogridView, gridControl1, false);
                }
            }


        }



        /// <summary>
        /// Sends notifications only while the Notificar column is visible, which is the
        /// payment/notification grouping mode. Otherwise it only shows a message.
        /// </summary>
        private void NotificarBarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            if (ReporteComparativogridView.Columns["Notificar"].Visible) {
                CLS_EstuderConfigurationInfo EmailOrigen = new CLS_EstuderConfigurationInfo();
                CLS_ClientConfiguration EmailOrigenConfig = new CLS_ClientConfiguration();
                // The client configuration supplies the sender login that is checked below.
                EmailOrigen = EmailOrigenConfig.GetConfig();

                // Sending goes ahead only when the configured SMTP login differs from the fixed
                // placeholder login, meaning a real sender has been set up.
                if (EmailOrigen.SmtpLogin != "remitente.predeterminado@correo.example") {
                    EnvioNotificaciones();
                } else {
                    MessageBox.Show("El Email Remitente de la empresa no esta Configurado", "Notificaciones", MessageBoxButtons.OK);
                }


            } else {
                MessageBox.Show("Disponible para Opcion Agrupado por Pagos/Notificaciones", "Notificaciones", MessageBoxButtons.OK);

            }



        }
        /// <summary>
        /// Mirrors the new Notificar value onto every row with the same DoctodePago39, so
        /// all lines of one payment are notified together. Only "V" and "R" rows are changed; rows
        /// with any other StatusP keep their own value.
        /// </summary>
        private void repositoryItemCheckEdit2_CheckedChanged(object sender, EventArgs e)
        {
            // Commits the check box to the focused row before the payment key and the new value
            // are read.
            ReporteComparativogridView.PostEditor();
            DevExpress.XtraEditors.CheckEdit chk = sender as DevExpress.XtraEditors.CheckEdit;
            var view = ReporteComparativogridView;
            var Col_pago = view.Columns["DoctodePago39"];
            var Col_notificar = view.Columns["Notificar"];
            int focusedrowhandle = view.FocusedRowHandle;
            // The payment number of the focused row is the key for choosing which rows change
            // together.
            var Fieldval_Pago = view.GetRowCellValue(focusedrowhandle, Col_pago).ToString();
            // The editor's own Checked state is the value copied to the other rows.
            var value = chk.Checked;
            // Runs over every data row, including the focused one, so the focused row is written
            // again with the same value when its StatusP is "V" or "R".
            for (int rHandle = 0; rHandle < view.DataRowCount; rHandle++)
            {
                if (view.IsDataRow(rHandle) && view.GetRowCellValue(rHandle, "DoctodePago39").ToString() == Fieldval_Pago)
                {
                    if (view.GetRowCellValue(rHandle, "StatusP").ToString()=="V")
                    {
                        view.SetRowCellValue(rHandle, Col_notificar, value);
                    }
                    if(view.GetRowCellValue(rHandle, "StatusP").ToString()=="R")
                    {
                        view.SetRowCellValue(rHandle, Col_notificar, value);
                    }
                }
            }
        }

        /// <summary>
        /// Applies template 1 to every row of the focused payment. Template 1 fits a Vencimiento of
        /// 3 up to but not including 6, and setting it clears templates 2 to 6, so a row holds at
        /// most one template. Unlike the Notificar handler, no PostEditor call is made before the
        /// loop.
        /// </summary>
        private void Plantilla1repositoryItemCheckEdit_CheckedChanged(object sender, EventArgs e) {
            DevExpress.XtraEditors.CheckEdit chk = sender as DevExpress.XtraEditors.CheckEdit;
            var view = ReporteComparativogridView;
            var Col_pago = view.Columns["DoctodePago39"];
            var Col_chek = view.Columns["Plantilla1"];
            int focusedrowhandle = view.FocusedRowHandle;
            var Fieldval_Pago = view.GetRowCellValue(focusedrowhandle, Col_pago).ToString();
            var value = chk.Checked;
            // The counters below hold the prompt answer for the whole loop, so the user is asked
            // at most once per click.
            int Vencimiento = 0;
            DialogResult dialogResult = DialogResult.None;
            bool Omitir = false;

            // Every data row of the view is visited, including rows scrolled out of view or inside
            // collapsed groups.
            for (int rHandle = 0; rHandle < view.DataRowCount; rHandle++)
            {
                // Rows are matched by the payment number in their text form, so rows of one
                // payment are changed as a group.
                if (view.IsDataRow(rHandle) && view.GetRowCellValue(rHandle, "DoctodePago39").ToString() == Fieldval_Pago)
                {
                    // Only "V" and "R" rows can take a template; rows with any other status have
                    // all six templates cleared in the else branch.
                    if (view.GetRowCellValue(rHandle, "StatusP").ToString()=="V" || view.GetRowCellValue(rHandle, "StatusP").ToString() == "R")
                    {
                        // The unboxing cast needs the cell to hold an int; any other type,
                        // including null, throws.
                        Vencimiento = (int)view.GetRowCellValue(rHandle, "Vencimiento");
                        // For example, Vencimiento 4 falls in range, so the row gets the new value
                        // and templates 2 to 6 are cleared without a prompt.
                        if (Vencimiento >= 3 && Vencimiento < 6)
                        {
                            view.SetRowCellValue(rHandle, Col_chek, value);
                            view.SetRowCellValue(rHandle, "Plantilla2", false);
                            view.SetRowCellValue(rHandle, "Plantilla3", false);
                            view.SetRowCellValue(rHandle, "Plantilla4", false);
                            view.SetRowCellValue(rHandle, "Plantilla5", false);
                            view.SetRowCellValue(rHandle, "Plantilla6", false);
                        }
                        else
                        {
                            // Only checking an out-of-range row asks for confirmation; unchecking
                            // always goes through.
                            if (value == true)
                            {
                                // The question is shown only for the first out-of-range row; later
                                // rows reuse the stored answer.
                                if (Omitir==false)
                                {
                                    // For example, with Vencimiento 7 on two rows of one payment,
                                    // the message appears once and the answer applies to both
                                    // rows.
                                    dialogResult = MessageBox.Show("Los rangos de la plantilla seleccionada no coinciden," + System.Environment.NewLine + "la Fecha Vencimiento debe ser >= 3 y < 6 dias,Desea Usarlo?", "Error de seleccion", MessageBoxButtons.YesNo);
                               
                                }
                                // A Yes answer applies template 1 anyway and clears the other
                                // templates, as in the in-range case.
                                if (dialogResult == DialogResult.Yes)
                                {
                                    view.SetRowCellValue(rHandle, Col_chek, value);
                                    view.SetRowCellValue(rHandle, "Plantilla2", false);
                                    view.SetRowCellValue(rHandle, "Plantilla3", false);
                                    view.SetRowCellValue(rHandle, "Plantilla4", false);
                                    view.SetRowCellValue(rHandle, "Plantilla5", false);
                                    view.SetRowCellValue(rHandle, "Plantilla6", false);
                                    Omitir = true;
                                }
                                else
                                {
                                    // Any answer other than Yes leaves template 1 unchecked on
                                    // this row. Templates 2 to 6 are not changed here.
                                    view.SetRowCellValue(rHandle, Col_chek, false);
                                    // Records that the question has been answered, so the dialog
                                    // is not shown again in this loop.
                                    Omitir = true;
                                }

                            }
                            else
                            {
                                // When unchecking, templates 2 to 6 are still cleared, so the row
                                // ends with no template set.
                                view.SetRowCellValue(rHandle, Col_chek, value);
                                view.SetRowCellValue(rHandle, "Plantilla2", false);
                                view.SetRowCellValue(rHandle, "Plantilla3", false);
                                view.SetRowCellValue(rHandle, "Plantilla4", false);
                                view.SetRowCellValue(rHandle, "Plantilla5", false);
                                view.SetRowCellValue(rHandle, "Plantilla6", false);
                            }
                        }
                        
                    }
                    else
                    {
                        // Rows whose status is neither "V" nor "R" lose every template, including
                        // template 1, whatever value was clicked.
                        view.SetRowCellValue(rHandle, "Plantilla1", false);
                        view.SetRowCellValue(rHandle, "Plantilla2", false);
                        view.SetRowCellValue(rHandle, "Plantilla3", false);
                        view.SetRowCellValue(rHandle, "Plantilla4", false);
                        view.SetRowCellValue(rHandle, "Plantilla5", false);
                        view.SetRowCellValue(rHandle, "Plantilla6", false);
                    }

                }

            }

        }


    }
        #endregion
}
