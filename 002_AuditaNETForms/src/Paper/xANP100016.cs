/*
 * Builds the filter dialog for a payments report that compares SAP and SAT data, and opens the
 * result in a separate grid form. On load, the mandatory SAP field boxes are checked and locked,
 * and two one-column vendor tables are bound to the Incluir and Excluir grids. The user fills
 * those grids by pasting from the clipboard or typing, and each entry is looked up in the vendor
 * catalog to set its status. Generar turns the date range, status, detail mode, vendor lists and
 * interval into strings and passes them to ReportePaper02. MostrarCamposReporte then shows or
 * hides report columns to match the checkboxes, by comparing checkbox names with the column-name
 * arrays below. Filling either vendor list clears the other list and the interval, and typing an
 * interval start clears both lists, so only one of these filters is active at a time.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper.Catalogos;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using CrystalDecisions.Shared;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100016 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Backing table for the Incluir grid. Its columns are added in the Load handler, so rows
        /// can only be added after Load has run.
        /// </summary>
        private DataTable dt_Incluir = new DataTable();
        /// <summary>
        /// Backing table for the Excluir grid, built the same way as dt_Incluir.
        /// </summary>
        private DataTable dt_Excluir = new DataTable();
        /// <summary>
        /// Report column names for the mandatory SAP group. A column is affected only when a
        /// checkbox name in that group contains the string as a case-sensitive substring. Repeated
        /// names are simply set twice with the same value.
        /// </summary>
        private string[] ColumnasSAP = new string[] { "CompanyCode", "ProfitCenter", "NumeroProveedor", "Nombre", "DoctoRegistro", "RFCProveedor", "FechaRegistro", "Factura", "Monto", "Moneda", "MontoML", "UUID", "Fechapago", "Doctodepago39", "MontoPagoFactura", "Moneda", "MontoML", "MontoMN", "TipodeCambio" };
        /// <summary>
        /// Report column names matched, by the same substring rule, against the checkbox names in
        /// the SAT optional group.
        /// </summary>
        private string[] ColumnasSAT = new string[] { "SATFolioFactura", "SATUUIDCompl", "SATEmitido", "SATFechaEmisor", "SATRFCEmisor", "SATNombreEmisor", "SATRFCReceptor", "SATMoneda", "SATMonto", "SATMontoFactura", "Dif_Factura", "Dif_Pago", "SATUUIDFactura", "SATReferencia", "NodosPago", "TipoCambioSAT", "Dif_SAT" };
        /// <summary>
        /// Column names matched against the checkbox names in the vendor catalog group.
        /// </summary>
        private string[] ColumnasProveedor = new string[] { "PVNumeroVendor", "PVNombreProveedor", "PVTelefono1", "PVCorreo" };
        /// <summary>
        /// Column names matched against the checkbox names in the directory group. An entry with no
        /// checkbox whose name contains it leaves that column's visibility unchanged.
        /// </summary>
        private string[] ColumnasContacto = new string[] { "CCNivelEscalacion", "CCCompanyCode", "CCPlanta", "CCNombreContacto", "CCTel1", "CCCorreo" };
        private CLS_Paper_Info Colores = new CLS_Paper_Info();

        public xANP100016()
        {
            InitializeComponent();

            // With headers turned off, Ctrl+C from this grid copies only the cell values, one per
            // line.
            IncluirgridView.OptionsBehavior.CopyToClipboardWithColumnHeaders = false;
            IncluirgridControl.ProcessGridKey += IncluirgridControl_ProcessGridKey;

            ExcluirgridView.OptionsBehavior.CopyToClipboardWithColumnHeaders = false;
            ExcluirgridControl.ProcessGridKey += ExcluirgridControl_ProcessGridKey;
        }
        private void xANP100016_Load(object sender, EventArgs e)
        {

            // Default start of the payment date range, assigned to the start date editor at the
            // end of Load.
            DateTime _Fecharef = new DateTime(2018, 09, 01);

            StatuscomboBoxEdit.SelectedIndex = 0;

            // Must run before the report is generated. It leaves every mandatory SAP box checked,
            // so every SAP column that a checkbox name matches is shown.
            BloquearCamposObligatorios();
            DetallescheckEdit.SelectedIndex = 0;

            ((DevExpress.XtraBars.BarStaticItem)this.FormNameBarStaticItem).Caption = this.Name;

            CLS_PProveedores_BAL _proveedoresBAL = new CLS_PProveedores_BAL();




            //catalogo de incluir
            dt_Incluir.Columns.Add("NumeroProveedor");
            // Estatus is typed bool so the grid's image check editor can show a found or not-found
            // icon. NumeroProveedor has no type given, so it defaults to string.
            dt_Incluir.Columns.Add("Estatus", typeof(bool));
            // Binding by FieldName ties the designer columns NumeroProveedor and Estatus to these
            // table columns.
            IncluirgridControl.DataSource = dt_Incluir;

            //catalogo de excluir
            dt_Excluir.Columns.Add("NumeroProveedor");
            dt_Excluir.Columns.Add("Estatus", typeof(bool));
            ExcluirgridControl.DataSource = dt_Excluir;

            FHAINIdateEdit.EditValue = _Fecharef;
            // The range runs from the fixed reference date up to the current moment.
            FHAFINdateEdit.EditValue = System.DateTime.Now;
        }

        #region Eventos
        #region Combo Status
        private void StatuscomboBoxEdit_DrawItem_1(object sender, DevExpress.XtraEditors.ListBoxDrawItemEventArgs e)
        {
            e.Appearance.DrawBackground(e.Cache, e.Bounds);
            Brush fore = new SolidBrush(e.Appearance.ForeColor);
            Brush whiteb = new SolidBrush(Color.White);
            Brush verdeb = new SolidBrush(Color.Green);
            Brush amarillob = new SolidBrush(Color.Yellow);
            Brush rojob = new SolidBrush(Color.Red);
            Pen cBordecolor = new Pen(e.Appearance.ForeColor);

            if (e.Index == 0)
            {
                CrearFondoColores(fore, whiteb, cBordecolor, e);
            }
            if (e.Index == 1)
            {
                CrearFondoColores(fore, verdeb, cBordecolor, e);
            }
            if (e.Index == 2)
            {
                CrearFondoColores(fore, rojob, cBordecolor, e);
            }

            fore.Dispose();
            whiteb.Dispose();
            verdeb.Dispose();
            amarillob.Dispose();
            rojob.Dispose();
            cBordecolor.Dispose();

            e.Handled = true;
        }
        /// <summary>
        /// Gives the closed combo the same colour as the chosen entry. For V and R the text colour
        /// equals the background, so the letter blends into the fill. Any other index, such as -1,
        /// leaves the colours unchanged.
        /// </summary>
        private void StatuscomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (StatuscomboBoxEdit.SelectedIndex == 0)
            {
                StatuscomboBoxEdit.BackColor = System.Drawing.Color.White;
                StatuscomboBoxEdit.ForeColor = System.Drawing.Color.Black;
            }
            if (StatuscomboBoxEdit.SelectedIndex == 1)
            {
                StatuscomboBoxEdit.BackColor = System.Drawing.Color.Green;
                StatuscomboBoxEdit.ForeColor = System.Drawing.Color.Green;
            }
            if (StatuscomboBoxEdit.SelectedIndex == 2)
            {
                StatuscomboBoxEdit.BackColor = System.Drawing.Color.Red;
                StatuscomboBoxEdit.ForeColor = System.Drawing.Color.Red;
            }

        }


        #endregion

        #region Opciones
        private void TodoscheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (TodoscheckEdit.Checked)
            {
                ActivarCamposOpcionales(true);
            }
            else
            {
                ActivarCamposOpcionales(false);
            }
        }

        private void DetallescheckEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (DetallescheckEdit.SelectedIndex == 1)
            {
                foreach (CheckEdit item in ProveedoresgroupControl.Controls)
                {
                    item.Checked = true;
                }
                foreach (CheckEdit item in ContactosgroupControl.Controls)
                {
                    item.Checked = true;
                }
            }
            else
            {
                if (!TodoscheckEdit.Checked)
                {
                    foreach (CheckEdit item in ProveedoresgroupControl.Controls)
                    {
                        item.Checked = false;
                    }
                    foreach (CheckEdit item in ContactosgroupControl.Controls)
                    {
                        item.Checked = false;
                    }
                }

            }


        }
        #endregion
        #region Excluir/Incluir Proveedores
        /// <summary>
        /// Toggles the vendor panel by resizing the form. ProveedorgroupControl starts at x=566
        /// with width 261, so its right edge is at 827. A width of 847 shows it, and 566 cuts it
        /// off. The height stays at 721 in both cases.
        /// </summary>
        private void ExcluirIncluircheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            if (ExcluirIncluircheckEdit.Checked)
            {
                this.Width = 847;
                this.Height = 721;
            }
            else
            {
                this.Width = 566;
                this.Height = 721;
            }
        }
        #endregion
        /// <summary>
        /// Collects all filters, calls ReportePaper02 and shows the result. bEnableEvents is
        /// cleared on entry, so a second click is ignored until the current run ends. Each exit
        /// path (success, interval error, exception) restores it, the cursor and the wait form.
        /// </summary>
        private void GenerarSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    // Lets the wait form and cursor paint before the blocking work starts.
                    System.Windows.Forms.Application.DoEvents();

                    CLS_Paper_BAL _bal = new CLS_Paper_BAL();
                    DataTable _dt = new DataTable();
                    

                    string _detalle = string.Empty;

                    string _Excluir = String.Empty;
                    string _Incluir = String.Empty;
                    string _FechaMX = String.Empty;
                    DataTable CCPlanta = new DataTable();

                    

                    string _validador = StatuscomboBoxEdit.Text == "Todos" ? "T" : StatuscomboBoxEdit.Text;

                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Generando Reporte...");



                    //detalle tipo
                    if (DetallescheckEdit.SelectedIndex == 0)
                    {
                        // "D" requests full detail (radio index 0). The else branch sends "A" for
                        // the grouped view.
                        _detalle = "D";
                    }
                    else
                    {
                        _detalle = "A";
                    }

                    

                    //catalogo de proveedores
                    if (ExcluirIncluircheckEdit.Checked)
                    {
                        //Proveedores a incluir
                        if (IncluirgridView.RowCount > 0)
                        {
                            // Joins every visible row's vendor number with commas, whatever its
                            // Estatus, e.g. rows 100 and 200 give "100,200". The lists are built
                            // only while the vendor panel is checked; otherwise both stay empty.
                            for (int i = 0; i < IncluirgridView.RowCount; i++)
                            {
                                bool estatus = (bool)IncluirgridView.GetRowCellValue(i, "Estatus");
                                if (string.IsNullOrEmpty(_Incluir))
                                {
                                    _Incluir = IncluirgridView.GetRowCellDisplayText(i, "NumeroProveedor").ToString();
                                }
                                else
                                {
                                    _Incluir = _Incluir + ',' + IncluirgridView.GetRowCellDisplayText(i, "NumeroProveedor").ToString();
                                }


                            }

                        }

                        //Proveedores a Excluir
                        if (ExcluirgridView.RowCount > 0 && ExcluirgridView.RowCount > 0)
                        {
                            // Builds the exclusion string the same way as the inclusion string,
                            // e.g. "300,400".
                            for (int i = 0; i < ExcluirgridView.RowCount; i++)
                            {
                                if (string.IsNullOrEmpty(_Excluir))
                                {
                                    _Excluir = ExcluirgridView.GetRowCellDisplayText(i, "NumeroProveedor").ToString();
                                }
                                else
                                {
                                    _Excluir = _Excluir + ',' + ExcluirgridView.GetRowCellDisplayText(i, "NumeroProveedor").ToString();
                                }


                            }

                        }
                        //validacion de intervalos
                        if ((FintextEdit.Text != "") && (IniciotextEdit.Text == ""))
                        {
                            // An interval end without a start is rejected. The wait form is closed
                            // first so the message box is not hidden behind it, and the guard is
                            // reset before returning.
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }
                            MessageBox.Show("No se ha capturado inicio del intervalo", "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            bEnableEvents = true;
                            Cursor = Cursors.Default;
                            return;
                        }



                    }
                    CLS_GeneralConfig_BAL _config = new CLS_GeneralConfig_BAL();
                    CLS_GeneralConfig_Info _conInfo_bak = new CLS_GeneralConfig_Info();
                    // The configured date type picks which SAT date column the report filters on.
                    // "Fecha de Facturación" selects FechaFacturacionSAT, and any other value
                    // selects FechaTimbradoSAT.
                    CLS_GeneralConfig_Info _conInfo = _config.GetGeneralConfigInfo();

                    string FECHACRITICO = string.Empty;
                    if (_conInfo.TipoFecha == "Fecha de Facturación")
                    {

                        FECHACRITICO = "FechaFacturacionSAT";
                    }
                    else
                    {

                        FECHACRITICO = "FechaTimbradoSAT";
                    }



                    //Fechas de Registro
                    string FHAINI = string.IsNullOrEmpty(FHAINIdateEdit.Text) ? "" : FHAINIdateEdit.DateTime.ToString("yyyy-MM-dd");
                    // An empty editor is sent as "" and a set date as yyyy-MM-dd, e.g. the default
                    // start becomes "2018-09-01".
                    string FHAFIN = string.IsNullOrEmpty(FHAFINdateEdit.Text) ? "" : FHAFINdateEdit.DateTime.ToString("yyyy-MM-dd");

                    splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                    splashScreenManager1.SetWaitFormDescription("Generando Reporte...");
                    // The interval texts are passed even when the vendor panel is unchecked, so a
                    // value typed earlier still reaches the query.
                    _dt = _bal.ReportePaper02(FHAINI, FHAFIN, _validador, _detalle, FECHACRITICO, _Incluir, _Excluir, IniciotextEdit.Text, FintextEdit.Text);
                    // Blocks until the report form is closed. That form receives the splash
                    // manager, which is why the visibility check follows before closing the wait
                    // form.
                    MostrarCamposReporte(_dt);

                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                        Cursor = Cursors.Default;
                    }
                    bEnableEvents = true;
                    Cursor = Cursors.Default;

                }
            }
            catch (Exception ex)
            {
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                    Cursor = Cursors.Default;
                }
                bEnableEvents = true;
                Cursor = Cursors.Default;
                // Shows the full exception text, stack trace included, after the UI state has been
                // restored.
                MessageBox.Show(ex.ToString(), "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);

            }




        }
        /// <summary>
        /// Asks for confirmation, deletes every row through the view, and then clears the bound
        /// table as well.
        /// </summary>
        private void VaciarListaExclusionsimpleButton_Click(object sender, EventArgs e)
        {
            if ((ExcluirgridView.RowCount > 0))
            {
                if (MessageBox.Show("Desea Vaciar la lista de Exclusion de Numero de Proveedor", "Vaciar", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    GridView view = this.ExcluirgridView;
                    VaciarListas(view);
                    dt_Excluir.Clear();
                }

            }

            else
            {
                MessageBox.Show("No hay Registros", "Vaciar", MessageBoxButtons.OK);
            }

        }
        /// <summary>
        /// Any change to the interval start empties both vendor lists, so an interval and a vendor
        /// list are never sent together. The paste handlers reset this box, which raises this
        /// handler too.
        /// </summary>
        private void IniciotextEdit_TextChanged(object sender, EventArgs e)
        {
            VaciarListas(IncluirgridView);
            VaciarListas(ExcluirgridView);
            dt_Incluir.Clear();
            dt_Excluir.Clear();

        }
        private void FintextEdit_TextChanged(object sender, EventArgs e)
        {

        }
        /// <summary>
        /// Ctrl+V adds each clipboard line as a vendor to include, and Enter commits a number typed
        /// in the new-item row. Both keys are always marked handled, so the grid never performs its
        /// own paste or Enter action. Errors from the catalog lookup are shown as a message, and
        /// the rows already added are kept.
        /// </summary>
        private void IncluirgridControl_ProcessGridKey(object sender, KeyEventArgs e)
        {
            try
            {
                CLS_PProveedores_BAL _catalogos = new CLS_PProveedores_BAL();
                DataTable _dt = new DataTable();
                if (e.KeyCode == Keys.V && e.Control)
                {
                    // Filling the include list empties the exclude list.
                    if (ExcluirgridView.RowCount > 0)
                    {
                        VaciarListas(ExcluirgridView);
                        dt_Excluir.Clear();
                    }
                    // Clearing a non-empty interval start raises IniciotextEdit_TextChanged, which
                    // also empties this include list before the pasted rows are added.
                    if (IniciotextEdit.Text != "" || FintextEdit.Text != "")
                    {
                        IniciotextEdit.Text = string.Empty;
                        FintextEdit.Text = string.Empty;
                    }


                    bool _estatus = true;

                    string[] _filas = new string[100];
                    // Splits on CR and LF and drops empty pieces, e.g. "100\r\n200\r\n" gives
                    // "100" and "200". When the clipboard holds no text, ClipboardData returns ""
                    // and nothing is added.
                    foreach (string s in ClipboardData.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        // Skips numbers already in the table. Single quotes are doubled so the
                        // value stays inside the Select filter literal, e.g. O'K becomes 'O''K'.
                        if (dt_Incluir.Select("NumeroProveedor='" + s.Replace("'", "''") + "'").Length == 0 && s != "")
                        {
                            // Estatus is true when the catalog lookup returns at least one row,
                            // and false otherwise. The number is added in both cases.
                            if (_catalogos.ListaProveedores(s).Rows.Count != 0)
                            {
                                _estatus = true;
                            }
                            else
                            {
                                _estatus = false;
                            }


                            // Values are written only if the computed handle is the new-item row.
                            // UpdateCurrentRow then commits that row into dt_Incluir.
                            IncluirgridView.AddNewRow();
                            int rowHandle = IncluirgridView.GetRowHandle(IncluirgridView.DataRowCount);

                            if (IncluirgridView.IsNewItemRow(rowHandle))
                            {
                                IncluirgridView.SetRowCellValue(rowHandle, IncluirgridView.Columns[0], s);
                                IncluirgridView.SetRowCellValue(rowHandle, IncluirgridView.Columns[1], _estatus);
                            }
                            IncluirgridView.UpdateCurrentRow();
                        }
                    }
                    e.SuppressKeyPress = true;
                    e.Handled = true;
                }
                else if (e.KeyCode == Keys.Return)
                {
                    // Only the new-item row is handled. Enter on an existing row is swallowed
                    // without any change.
                    int rowHandle = IncluirgridView.FocusedRowHandle;
                    if (IncluirgridView.IsNewItemRow(rowHandle))
                    {
                        bool _estatus = true;
                        string cadena = "";
                        // EditingValue holds the text still in the cell editor, which has not yet
                        // been posted to the row.
                        cadena = Convert.ToString(IncluirgridView.EditingValue);
                        if (dt_Incluir.Select("NumeroProveedor='" + cadena.Replace("'", "''") + "'").Length == 0 && cadena != "")
                        {
                            if (_catalogos.ListaProveedores(cadena).Rows.Count != 0)
                            {
                                _estatus = true;
                            }
                            else
                            {
                                _estatus = false;
                            }

                            if (IncluirgridView.IsNewItemRow(rowHandle))
                            {
                                IncluirgridView.SetRowCellValue(rowHandle, IncluirgridView.Columns[0], cadena);
                                IncluirgridView.SetRowCellValue(rowHandle, IncluirgridView.Columns[1], _estatus);
                            }
                            IncluirgridView.UpdateCurrentRow();
                        }

                    }
                    e.SuppressKeyPress = true;
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Same confirm-and-clear flow as the exclusion button, for the include list.
        /// </summary>
        private void VaciarInluirsimpleButton_Click(object sender, EventArgs e)
        {

            if ((IncluirgridView.RowCount > 0))
            {
                if (MessageBox.Show("Desea Vaciar la lista de Incluicion de Numero de Proveedor", "Vaciar", MessageBoxButtons.OKCancel) == DialogResult.OK)
                {
                    GridView view = this.IncluirgridView;
                    VaciarListas(view);
                    dt_Incluir.Clear();
                }

            }

            else
            {
                MessageBox.Show("No hay Registros", "Vaciar", MessageBoxButtons.OK);
            }

        }
        /// <summary>
        /// Mirror of IncluirgridControl_ProcessGridKey for the exclude list. A paste here empties
        /// the include list and the interval, and each entry gets its Estatus from the same catalog
        /// lookup.
        /// </summary>
        private void ExcluirgridControl_ProcessGridKey(object sender, KeyEventArgs e)
        {
            try
            {
                CLS_PProveedores_BAL _catalogos = new CLS_PProveedores_BAL();
                DataTable _dt = new DataTable();
                if (e.KeyCode == Keys.V && e.Control)
                {
                    if (IncluirgridView.RowCount > 0)
                    {
                        VaciarListas(IncluirgridView);
                        dt_Incluir.Clear();
                    }
                    if (IniciotextEdit.Text != "" || FintextEdit.Text != "")
                    {
                        IniciotextEdit.Text = string.Empty;
                        FintextEdit.Text = string.Empty;
                    }

                    bool _estatus = true;

                    string[] _filas = new string[100];
                    foreach (string s in ClipboardData.Split(new char[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
                    {
                        // Same duplicate check and quote doubling as the include handler, applied
                        // to dt_Excluir.
                        if (dt_Excluir.Select("NumeroProveedor='" + s.Replace("'", "''") + "'").Length == 0 && s != "")
                        {
                            if (_catalogos.ListaProveedores(s).Rows.Count != 0)
                            {
                                _estatus = true;
                            }
                            else
                            {
                                _estatus = false;
                            }


                            ExcluirgridView.AddNewRow();
                            int rowHandle = ExcluirgridView.GetRowHandle(ExcluirgridView.DataRowCount);

                            if (ExcluirgridView.IsNewItemRow(rowHandle))
                            {
                                ExcluirgridView.SetRowCellValue(rowHandle, ExcluirgridView.Columns[0], s);
                                ExcluirgridView.SetRowCellValue(rowHandle, ExcluirgridView.Columns[1], _estatus);
                            }
                            ExcluirgridView.UpdateCurrentRow();
                        }
                    }
                    e.SuppressKeyPress = true;
                    e.Handled = true;
                }
                else if (e.KeyCode == Keys.Return)
                {
                    // As in the include handler, only the new-item row is committed, using the
                    // uncommitted editor text.
                    int rowHandle = ExcluirgridView.FocusedRowHandle;
                    if (ExcluirgridView.IsNewItemRow(rowHandle))
                    {
                        bool _estatus = true;
                        string cadena = "";
                        cadena = Convert.ToString(ExcluirgridView.EditingValue);
                        if (dt_Excluir.Select("NumeroProveedor='" + cadena.Replace("'", "''") + "'").Length == 0 && cadena != "")
                        {
                            if (_catalogos.ListaProveedores(cadena).Rows.Count != 0)
                            {
                                _estatus = true;
                            }
                            else
                            {
                                _estatus = false;
                            }

                            if (ExcluirgridView.IsNewItemRow(rowHandle))
                            {
                                ExcluirgridView.SetRowCellValue(rowHandle, ExcluirgridView.Columns[0], cadena);
                                ExcluirgridView.SetRowCellValue(rowHandle, ExcluirgridView.Columns[1], _estatus);
                            }
                            ExcluirgridView.UpdateCurrentRow();
                        }

                    }
                    e.SuppressKeyPress = true;
                    e.Handled = true;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
        /// <summary>
        /// Checks and locks every mandatory SAP box so these columns cannot be deselected. The cast
        /// requires every child of the group to be a CheckEdit.
        /// </summary>
        private void BloquearCamposObligatorios()
        {
            foreach (Control item in groupControlObligatoriosSAP.Controls)
            {
                CheckEdit _check = (CheckEdit)item;
                _check.Checked = true;
                _check.Properties.ReadOnly = true;

            }

        }

        /// <summary>
        /// Opens the comparison form, loads it with the report table, adjusts its columns and
        /// ribbon for the chosen detail mode, and shows it modally.
        /// </summary>
        private void MostrarCamposReporte(DataTable dt)
        {
            xANP100017 _xANP100017 = new xANP100017();
            _xANP100017.SP = splashScreenManager1;
            _xANP100017.dt_grid = dt;
            _xANP100017.gridControl1.DataSource = dt;
            _xANP100017.ReporteComparativogridView.ExpandAllGroups();
            System.Windows.Forms.Application.DoEvents();
            // In grouped mode, rows are grouped by DoctodePago39. BeginSort and EndSort batch the
            // regrouping into one update, and the finally block makes sure EndSort always runs.
            // The column must exist in the view, or setting GroupIndex fails.
            if (DetallescheckEdit.SelectedIndex == 1)
            {
                GridColumn columna = _xANP100017.ReporteComparativogridView.Columns["DoctodePago39"];
                _xANP100017.ReporteComparativogridView.BeginSort();
                try
                {
                    _xANP100017.ReporteComparativogridView.ClearGrouping();
                    columna.GroupIndex = 0; //esta linea realiza la agrupacion.
                }
                finally
                {
                    _xANP100017.ReporteComparativogridView.EndSort();
                    _xANP100017.ReporteComparativogridView.ExpandAllGroups();
                    System.Windows.Forms.Application.DoEvents();
                }

            }
            else
            {

                // In full-detail mode, the notification and template columns are hidden and the
                // matching ribbon items are disabled by name.
                _xANP100017.ReporteComparativogridView.Columns["Notificar"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["CCNivelEscalacion"].OptionsColumn.AllowEdit = false;
                _xANP100017.ReporteComparativogridView.Columns["Plantilla1"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["Plantilla2"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["Plantilla3"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["Plantilla4"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["Plantilla5"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["Plantilla6"].Visible = false;
                _xANP100017.ReporteComparativogridView.Columns["Vencimiento"].Visible = false;

                _xANP100017.RibbonControl.Pages[0].Groups[0].Ribbon.Items["NotificacionesbarSubItem"].Enabled = false;
                _xANP100017.RibbonControl.Pages[0].Groups[0].Ribbon.Items["PlantillasbarSubItem"].Enabled = false;
                _xANP100017.RibbonControl.Pages[0].Groups[0].Ribbon.Items["NotificarBarButtonItem"].Enabled = false;
            }

            // For each checkbox, every column name contained in its Name takes the box's checked
            // state. A name can match several columns, and the last matching box in control order
            // decides.
            foreach (Control item in groupControlObligatoriosSAP.Controls)
            {
                CheckEdit _checks = (CheckEdit)item;

                foreach (var _cols in ColumnasSAP)
                {
                    if (item.Name.Contains(_cols))
                    {
                        _xANP100017.ReporteComparativogridView.Columns[_cols].Visible = _checks.Checked;
                    }
                }

            }
            foreach (Control item in SATgroupControl.Controls)
            {
                CheckEdit _checks = (CheckEdit)item;

                foreach (var _cols in ColumnasSAT)
                {
                    if (item.Name.Contains(_cols))
                    {
                        _xANP100017.ReporteComparativogridView.Columns[_cols].Visible = _checks.Checked;
                    }
                }

            }
            foreach (Control item in ProveedoresgroupControl.Controls)
            {
                CheckEdit _checks = (CheckEdit)item;

                foreach (var _cols in ColumnasProveedor)
                {
                    if (item.Name.Contains(_cols))
                    {
                        _xANP100017.ReporteComparativogridView.Columns[_cols].Visible = _checks.Checked;
                    }
                }

            }
            foreach (Control item in ContactosgroupControl.Controls)
            {
                CheckEdit _checks = (CheckEdit)item;

                foreach (var _cols in ColumnasContacto)
                {
                    if (item.Name.Contains(_cols))
                    {
                        _xANP100017.ReporteComparativogridView.Columns[_cols].Visible = _checks.Checked;
                    }
                }

            }

            // Modal, so the filter form waits here until the report form is closed.
            _xANP100017.ShowDialog();


        }

        /// <summary>
        /// Sets every optional box to the same state. SAP boxes are not touched, so they stay
        /// locked and checked.
        /// </summary>
        private void ActivarCamposOpcionales(bool valor)
        {
            foreach (Control item in SATgroupControl.Controls)
            {
                CheckEdit _check = (CheckEdit)item;
                _check.Checked = valor;

            }
            foreach (Control item in ProveedoresgroupControl.Controls)
            {
                CheckEdit _check = (CheckEdit)item;
                _check.Checked = valor;

            }
            foreach (Control item in ContactosgroupControl.Controls)
            {
                CheckEdit _check = (CheckEdit)item;
                _check.Checked = valor;
            }
        }

        /// <summary>
        /// Draws a 50-pixel outlined swatch with a 48-pixel fill one pixel inside it, e.g. a
        /// 20-pixel-high item gives a 16-pixel outline and a 14-pixel fill. The string is drawn at
        /// +65 and is empty, so no text appears.
        /// </summary>
        private void CrearFondoColores(Brush borde, Brush Colorfondo, Pen ColorDefault, ListBoxDrawItemEventArgs e)
        {
            e.Graphics.DrawRectangle(ColorDefault, e.Bounds.Left + 2, e.Bounds.Top + 2, 50, e.Bounds.Height - 4);
            e.Graphics.FillRectangle(Colorfondo, e.Bounds.Left + 3, e.Bounds.Top + 3, 48, e.Bounds.Height - 6);
            e.Graphics.DrawString("", e.Appearance.Font, borde, e.Bounds.Left + 65, e.Bounds.Top + 2);
        }
        /// <summary>
        /// Deletes from the last row to the first so each remaining index stays valid, e.g. three
        /// rows are removed as 2, 1, 0. Going upward would skip rows as they shift.
        /// </summary>
        private void VaciarListas(GridView View)
        {
            for (int i = View.RowCount - 1; i >= 0; i--)
            {
                View.DeleteRow(i);
            }

        }

        /// <summary>
        /// Returns the clipboard text, or "" when the clipboard is empty or holds no text format.
        /// The paste handlers rely on "" producing no entries.
        /// </summary>
        private string ClipboardData
        {
            get
            {
                IDataObject data = Clipboard.GetDataObject();

                if (data == null)
                {
                    return "";
                }

                if (data.GetDataPresent(DataFormats.Text))
                {
                    return (string)data.GetData(DataFormats.Text);
                }
                return "";
            }
            set
            {
                Clipboard.SetDataObject(value);
            }
        }
    }
}
