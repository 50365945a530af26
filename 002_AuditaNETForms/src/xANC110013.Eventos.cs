#pragma warning disable
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public partial class xANC110013 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Eventos
        // Immediate find search - Search as you type
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Hide the panel if it's already visible
            if (this.ImportGrid1View.IsFindPanelVisible)
            {
                // Return here so the same button toggles the panel: the first click shows it, the
                // next click hides it.
                this.ImportGrid1View.HideFindPanel();
                return;
            }
            this.ImportGrid1View.ShowFindPanel();
        }

        // Export current grid to Excel 
        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Here we see if the column "Cancelado" is visible
            // and if so, we save it, so after executing the export
            // it will be visible again
            bool visible = ImportGrid1View.Columns["Cancelado"].Visible;

            // We're exporting the grid that contains the data
            // we need the cancelled column to be visible
            if (!visible)
                this.IsCancelledGridColumn.Visible = true;

            // The column is made visible before this call and hidden again after it returns. Any
            // column change made inside the export is therefore lost when it is hidden. If the
            // export throws, the column stays visible.
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.ImportGrid2Control1);
            
            // Restores the original
            if (!visible)
                this.IsCancelledGridColumn.Visible = false;
        }

        // Preview grid data before printing
        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.ImportGrid1View.ShowPrintPreview();
        }

        //export excel 2
        private void ExportarExcel2BarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // Polls the action to prevent the user from clicking 
                // on the option several times and opening different
                // dialogs each time.
                if (bEnableEvents)
                {
                    // It also prevents the user from clicking 
                    // several times even when the thread is running
                    if (callback_Excel.ThreadToRun != null && callback_Excel.ThreadToRun.IsAlive)
                        return;

                    // Disables the triggered event because we're starting a thread
                    bEnableEvents = false;

                    #region Reading Parameters

                    // Retrieves the current origins
                    string Origenlabel = this.OrigenlabelControl.Text;

                    // Gets the current AgrupacionIdList
                    var agrupacionIdList = ctrL_GeneralAgrupacion1.AgrupacionIdList;

                    // Current year
                    int Anio = AnioSeleccionado;

                    // Current month
                    string Mes = MesSeleccionado;

                    // Current origins
                    List<OrigenStruct> autoresConsultados = OrigenesConsultados;

                    // The type of taxes
                    int TipoImpuesto = 0;
                    
                    // Origins list
                    List<string> AutoresList = new List<string>();

                    #endregion

                    // The customer sees a save file dialog
                    FileDialog f = new SaveFileDialog();
                    f.Filter = "Excel File|*.xls";
                    f.Title = "Exportar Archivo";
                    f.FileName = "ComprobantesImportados.xls";
                    // On Cancel the export does not run and the button is enabled again.
                    if (f.ShowDialog() != DialogResult.OK)
                    {
                        bEnableEvents = true;
                        return;
                    }

                    // These early returns happen before the splash is shown and enable the
                    // button again.
                    if (string.IsNullOrWhiteSpace(f.FileName))
                    {
                        MessageBox.Show("No se asigno un nombre al archivo", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        bEnableEvents = true;
                        return;
                    }

                    // A name typed without an extension gets ".xls" added, so "Reporte" becomes
                    // "Reporte.xls".
                    if (string.IsNullOrWhiteSpace(Path.GetExtension(f.FileName)))
                        f.FileName = f.FileName + ".xls";

                    // VERIFICADOR 
                    if (autoresConsultados == null)
                    {
                        bEnableEvents = true;
                        return;
                    }

                    // Se muestra en ventana de cargando cantidades,
                    this.LoadingSplash.Show();
                    SetProgramMessage("Obteniendo información");

                    // Determines the origins that were selected to be exported
                    string[] TextoOrigenes = Origenlabel.Split(',');
                    // Each origin label entry is compared with its quotes stripped, but it is
                    // added to AutoresList with the quotes kept. So "'A'" matches origin A and is
                    // stored as "'A'".
                    for (int i = 0; i < TextoOrigenes.Length; i++)
                        if (OrigenesConsultados.Exists(x => x.Nombre == TextoOrigenes[i].Replace("'", string.Empty)))
                            AutoresList.Add(TextoOrigenes[i]);
                    
                    // Sets the type of taxes to print
                    if (CurrentSettings.ShowTaxesSum)
                        TipoImpuesto = 1;
                    else if (CurrentSettings.ShowTaxesDetail)
                        TipoImpuesto = 2;

                    // A SplashScreen is shown
                    this.LoadingSplash.Show("Espere un momento", "Consultando información...");
                    
                    // We launch the thread that will export the data to Excel
                    string Origenes = OrigenlabelControl.Text;
                    // The export runs off the UI thread. bEnableEvents stays false from here, and
                    // the IsAlive check above also refuses a second start while this thread is
                    // alive.
                    callback_Excel.RunMethod(new System.Threading.Thread(() =>
                    {
                        // CurrentSettings is read when the thread runs, not when it is queued, so
                        // a settings change made meanwhile reaches the export. Year, month, tax
                        // type and origins are copied into locals first and stay fixed.
                        ExportExcel(Anio, Mes, TipoImpuesto, Origenes, CurrentSettings.m_gMaestraBAL, CurrentSettings.FieldsMaestra, f.FileName);
                    })); 
                }
            }
            catch (Exception Start_ex)
            {
                MessageBox.Show("Exportar Excel: " + Start_ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
        // The grid is displaying the data
        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            // Specific culture to format money type
            System.Globalization.NumberFormatInfo nfi = (System.Globalization.NumberFormatInfo)System.Globalization.CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            // Pattern 9 puts the minus sign before the currency symbol with a space, so -1234.5
            // shows as "-$ 1,234.50" instead of the default "($1,234.50)". The clone is needed
            // because the culture's own NumberFormat may not be writable.
            nfi.CurrencyNegativePattern = 9;

            // So if we have that format we print currency
            string Formato = String.Format(nfi, "{0:c2}", e.Value);

            // The columns that will be shown with currency format
            if (e.Column.FieldName == "Total" || e.Column.FieldName == "Subtotal" || e.Column.FieldName == "Iva" || e.Column.FieldName == "Descuento")
                e.DisplayText = Formato;
        }
        // Fill custom unbound columns with data
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            // Checks that the unbound column is one of the new columns
            if (!columnasNuevas.Contains(e.Column.FieldName) || !e.IsGetData) return;

            // The current row
            LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo row = (LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo)e.Row;

            // Checks if the instance is not null
            if (row == null || dtFacturasImpuestos == null || dtFacturasImpuestos.Rows.Count <= 0) return;
            
            // The row that matches the tax for the specified ID
            DataRow[] Rows = dtFacturasImpuestos.Select(String.Format("ID={0} AND IMP='{1}'", row.ID, e.Column.FieldName.Trim()));

            // Checks if there's a row
            if (!(Rows.Length > 0)) return;

            // Gets the specified tax
            double TaxValue = Convert.ToDouble(Rows[0]["IMPORTE"].ToString());

            // Casts it into a currency notation
            e.Value = ToCurrency(TaxValue, row);
        }

        /// <summary>
        /// Displays with a highlighted background the rows that contain
        /// a cancelled CFDI
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Negative handles are group rows and other non-data rows, which have no Cancelado
            // cell to read.
            if (e.RowHandle >= 0)
            {
                // Convert.ToBoolean returns false for null, so rows with no Cancelado value keep
                // the default look.
                if (Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"]) ))
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }

        /// <summary>
        /// Runs each time the layout of the
        /// DevExpress view changes, this event lets us
        /// save the settings of the grid.
        /// </summary>
        private void ImportGrid1View_Layout(object sender, EventArgs e)
        {
            // This runs on every layout change, including ones made while the form loads. Save
            // failures are swallowed so a layout write can never break the grid.
            try
            {
                // The DevExpress class that lets us serialize the view
                LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl gr_class = new LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_xtraGridControl();

                // Serialize the view
                gr_class.SaveDevexpressLayout(GetNameLayout(OrigenSeleccionado), this.ImportGrid1View);
            }
            catch { }
        }
        #endregion

        #region MetodosZalbeno
        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

        }
        
        private string BuscaConexionZalbeno(int IDproy)
        {
            try { 
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project Project = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy LicenseServiceProxy = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();

                //Se comprueba que el web service se encuentre operativo
                LicenseServiceProxy.LicenseServiceActive();

                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo _projectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                
                //Consumo de servicio web para obtener el proyecto
                _projectInfo = LicenseServiceProxy.GetProject(IDproy);

                if (_projectInfo != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 Config99 = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();

                    CLS_ConnectionStringsInfo _connInfo = (Project.GetConnectionStringsObject(_projectInfo));

                    // This returns SystemConnectionString, while BuscaBaseDatosZalbeno reads
                    // DbSystem from the same object. Apart from that, the two methods follow the
                    // same steps.
                    return _connInfo.SystemConnectionString;

                }

                // An empty string means the license service returned no project for this ID.
                // Callers must check for it before connecting.
                return "";
            }
            catch (Exception ex)
            {
                // Only the message is kept. The original exception type and stack trace are lost.
                throw new Exception(ex.Message);
            }
        }
        private string BuscaBaseDatosZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project Project = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy LicenseServiceProxy = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();

                //Se comprueba que el web service se encuentre operativo
                LicenseServiceProxy.LicenseServiceActive();

                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo _projectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

                //Consumo de servicio web para obtener el proyecto
                _projectInfo = LicenseServiceProxy.GetProject(IDproy);

                if (_projectInfo != null)
                {
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Config99 Config99 = new LORVAVEX.EVRERA.BusinessLayer.CLS_Config99();

                    CLS_ConnectionStringsInfo _connInfo = (Project.GetConnectionStringsObject(_projectInfo));

                    return _connInfo.DbSystem;

                }

                // An empty string means no project was found for this ID.
                return "";
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        private bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL cls_ExportaZalbeno = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();

            // A new business-layer object is created for every check. No connection state is kept
            // between calls.
            return cls_ExportaZalbeno.VerificaConexionZalbeno(StringConexionZalbeno);

        }
        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL cls_ExportaZalbeno = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ExportarZalbeno_BAL();

            return cls_ExportaZalbeno.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);

        }

        private void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

        }

        #endregion
        #region Disposer
        // Disposes of any assets used by the form
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            // Always runs, even when components is null, so the base form and its DevExpress
            // controls are disposed either way.
            base.Dispose(disposing);
        }
        #endregion
    }
}
