/*
 * Searches stored digital tax invoices by date range, origin, issuer and receiver tax ID, folio
 * and project, shows the results in a grid, and acts on the rows the user checks. The search
 * button checks the filters, copies them into locals and starts GetPaginas on a worker thread
 * through callback. Gotothepage reloads one page through GetComprobantes, and lsttogrid turns the
 * fetched list into a DataTable for the grid. m_gMaestraBAL is shared state: the XML and print
 * actions point it at the project's connection with ConnectionChange(true), then put it back on
 * the system connection in finally. bEnableEvents is cleared while a guarded handler runs, so a
 * nested guarded event does nothing, and it is restored in finally.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Threading;
using Ionic.Zip;
using System.Data.SqlClient;
using System.Data.OleDb;
using DevExpress.XtraSplashScreen;
using System.Linq.Expressions;
using ClosedXML.Excel;
using System.Globalization;
using AuditaNET.Classes;

namespace AuditaNET.Forms
{
    /// <summary>
    /// Clase: xANC110014
    /// </summary>
    /// <remarks>
    /// Comprobantes Fiscales Digitales
    /// </remarks>
    public partial class xANC110014 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Reads the current filters and fetches one page of invoices. When IsSearch is false, it
        /// disables the controls and runs GetComprobantes on callback's worker thread. When
        /// IsSearch is true, it runs GetComprobantes on the calling thread and always asks for page
        /// 1, whatever Page holds. Both tax IDs are upper-cased, but the folio is passed as typed.
        /// </summary>
        private void Gotothepage(int Page, bool IsSearch = false)
        {
            try
            {
                // The filters are read here, on the calling thread, and captured by the lambda, so
                // the worker thread never reads the controls. AnioSpinEdit holds the start date
                // and MonthComboBoxEdit the end date. The '/' in the format is replaced by the
                // current culture's date separator.
                var finicialNext = this.AnioSpinEdit.DateTime.ToString("yyyy/MM/dd");
                var ffinalNext = this.MonthComboBoxEdit.DateTime.ToString("yyyy/MM/dd");
                var OrigenNext = !string.IsNullOrEmpty(this.OrigencheckedComboBoxEdit.Text) ? this.OrigencheckedComboBoxEdit.Text : string.Empty;
                
                var RfcEmisorNext = this.RFCEMISORtextEdit.Text.ToString();
                var RFCReceptorNext = this.RFCRECEPTORtextEdit.Text.ToString();
                var FolioFiscalNext = this.FOLIOFISCALtextEdit.Text.ToString();
                if (!IsSearch)
                {
                    this.ControlsFalse();
                    callback.RunMethod(new Thread(() =>
                        {
                            this.GetComprobantes(finicialNext, ffinalNext, OrigenNext, RfcEmisorNext?.ToUpper(), RFCReceptorNext?.ToUpper(), FolioFiscalNext, Page);
                        }));
                }
                else if (IsSearch)
                {
                    this.GetComprobantes(finicialNext, ffinalNext, OrigenNext, RfcEmisorNext?.ToUpper(), RFCReceptorNext?.ToUpper(), FolioFiscalNext, 1);
                }

            }
            catch (Exception ex)
            {

                // Any failure is rethrown as a plain Exception whose message carries this method's
                // name, the original message and its stack trace. The original exception type is
                // not kept.
                throw new Exception(string.Format("Gotothepage:{0}", ex.Message + Environment.NewLine + ex.StackTrace));
            }
        }
        /// <summary>
        /// Builds the grid's DataTable with one row per invoice, in list order. Some columns come
        /// from values already on the object and others from attributes read out of its raw XML
        /// through getvalue. An empty list leaves the grid with no data source, and a showing wait
        /// form is closed at the end.
        /// </summary>
        private void lsttogrid(List<CLS_gMaestraInfo> m_gMaestraList)
        {

            DataTable Dt = new DataTable();
            Dt.Columns.Add("Origen", typeof(string));
            Dt.Columns.Add("ID", typeof(string));
            Dt.Columns.Add("RFCReceptor", typeof(string));
            Dt.Columns.Add("RazonSocialReceptor", typeof(string));
            Dt.Columns.Add("RFCEmisor", typeof(string));
            Dt.Columns.Add("RazonSocialEmisor", typeof(string));
            Dt.Columns.Add("FechaFacturacion", typeof(string));
            Dt.Columns.Add("FechaTimbrado", typeof(string));
            Dt.Columns.Add("UUID", typeof(string));
            Dt.Columns.Add("Serie", typeof(string));
            Dt.Columns.Add("Folio", typeof(string));
            Dt.Columns.Add("TipoComprobante", typeof(string));
            // Money columns are typed double so the grid orders them as numbers. The other
            // columns, dates included, are strings.
            Dt.Columns.Add("Subtotal", typeof(double));
            Dt.Columns.Add("Descuento", typeof(double));
            Dt.Columns.Add("ImporteBase", typeof(double));
            Dt.Columns.Add("TotalImpuestosTrasladados", typeof(double));
            Dt.Columns.Add("TotalImpuestosRetenidos", typeof(double));            
            Dt.Columns.Add("Total", typeof(double));
            Dt.Columns.Add("Moneda", typeof(string));
            Dt.Columns.Add("TipoCambio", typeof(string));
            Dt.Columns.Add("EstatusSAT", typeof(string));
            Dt.Columns.Add("FechaIniSAT", typeof(string));
            Dt.Columns.Add("FechaUltSAT", typeof(string));
            Dt.Columns.Add("MetodoDePago", typeof(string));
            Dt.Columns.Add("FormaDePago", typeof(string));
            Dt.Columns.Add("CondicionesDePago", typeof(string));
            Dt.Columns.Add("VersionCFDI", typeof(string));
            Dt.Columns.Add("IsValid", typeof(bool));
            Dt.Columns.Add("Cancelado", typeof(bool));
            Dt.Columns.Add("PeriodicidadPago", typeof(string));
            Dt.Columns.Add("TipoNomina", typeof(string));

            foreach (CLS_gMaestraInfo row in m_gMaestraList)
            {
                DataRow dr = Dt.NewRow();
                // If any assignment throws, such as a tax total in the XML that is not a number,
                // the row is marked as not valid. The row is still added with only the columns
                // filled before the failure, so the grid keeps one row per invoice.
                try
                {                    dr["Origen"] = row.Origen;
                    dr["ID"] = row.ID;
                    dr["RFCReceptor"] = row.RFCReceptor;
                    dr["RazonSocialReceptor"] = row.RazonSocialReceptor;
                    dr["RFCEmisor"] = row.RFCEmisor;
                    dr["RazonSocialEmisor"] = row.RazonSocialEmisor;
                    dr["FechaFacturacion"] = row.FechaFacturacion;
                    dr["FechaTimbrado"] = row.FechaTimbrado;
                    dr["UUID"] = row.uuid;
                    dr["Serie"] = row.Serie;
                    dr["Folio"] = row.Folio;
                    dr["TipoComprobante"] = row.TipoComprobante;
                    dr["Subtotal"] = row.Subtotal;
                    dr["Descuento"] = row.Descuento;
                    // The base amount is the subtotal after discount. For example, Subtotal 1000
                    // and Descuento 50 give 950.
                    dr["ImporteBase"] = row.Subtotal - row.Descuento;
                    dr["TotalImpuestosTrasladados"] = (!string.IsNullOrWhiteSpace(this.getvalue(row.XML, "TotalImpuestosTrasladados="))) ? Convert.ToDouble((this.getvalue(row.XML, "TotalImpuestosTrasladados="))) : 0.0;
                    dr["TotalImpuestosRetenidos"] = (!string.IsNullOrWhiteSpace(this.getvalue(row.XML, "TotalImpuestosRetenidos="))) ? Convert.ToDouble((this.getvalue(row.XML, "TotalImpuestosRetenidos="))) : 0.0;                    
                    dr["Total"] = row.Total;
                    dr["Moneda"] = row.Moneda;
                    dr["TipoCambio"] = row.TipoDeCambio;
                    // A stored SAT status is used as is. When it is blank, the status comes from
                    // Cancelado: true shows CANCELADO and false shows VIGENTE.
                    dr["EstatusSAT"] = string.IsNullOrWhiteSpace(row.EstatusSAT) ? row.Cancelado ? "CANCELADO" : "VIGENTE" : row.EstatusSAT;
                    dr["FechaIniSAT"] = row.FechaIniSAT;
                    dr["FechaUltSAT"] = row.FechaUltSAT;
                    // Only VersionCFDI exactly "3.3" reads the MetodoPago and FormaPago
                    // attributes. Any other value reads MetodoDePago and FormaDePago. A missing
                    // attribute yields an empty string.
                    dr["MetodoDePago"] = row.VersionCFDI == "3.3" ? this.getvalue(row.XML, "MetodoPago=") : this.getvalue(row.XML, "MetodoDePago=");
                    dr["FormaDePago"] = row.VersionCFDI == "3.3" ? this.getvalue(row.XML, "FormaPago=") : this.getvalue(row.XML, "FormaDePago=");
                    dr["CondicionesDePago"] = this.getvalue(row.XML, "CondicionesDePago=");
                    dr["VersionCFDI"] = row.VersionCFDI;
                    dr["IsValid"] = row.IsValid;
                    dr["Cancelado"] = row.Cancelado;
                    dr["PeriodicidadPago"] = row.PeriodicidadPago;
                    dr["TipoNomina"] = row.TipoNomina;
                }
                catch (Exception)
                {
                    dr["IsValid"] = false;
                }
                Dt.Rows.Add(dr);
            }

            // Dt is never null here, so only the row count decides. With no rows, the grid gets
            // null rather than an empty table.
            if (Dt != null && Dt.Rows.Count > 0)
            {
                this.ImportGrid2Control1.DataSource = Dt;
            }
            else
            {
                this.ImportGrid2Control1.DataSource = null;
            }
            // The check keeps CloseWaitForm from running when no wait form is showing.
            if (this.splashScreenManager1.IsSplashFormVisible)
            {
                this.splashScreenManager1.CloseWaitForm();
            }
        }
        /// <summary>
        /// Fills the project picker from the table returned by CLS_Functions and keeps that table
        /// in projectsWithAuditaNET. Each item's value is the row's EbookConnection and its
        /// description is PROJECTNAME. A null or empty table adds no items.
        /// </summary>
        void GetProyectList()
        {
            projectsWithAuditaNET = CLS_Functions.GetProjectsWithAuditaNET();
            if (projectsWithAuditaNET != null && projectsWithAuditaNET.Rows.Count > 0)
            {
                var m_verifyProyectsBAL = new CLS_VerifyProyectsBAL();
                foreach (DataRow item in projectsWithAuditaNET.Rows)
                {
                    this.ProyectcheckedComboBoxEdit.Properties.Items.Add(item["EbookConnection"].ToString(), item["PROJECTNAME"].ToString());
                }
            }
        }

        /// <summary>
        /// Points m_gMaestraBAL at a data source by replacing it with a new instance. With
        /// Ischange, the connection comes from the ListBusinesses entry whose RazonSocial equals
        /// the project label's text. Otherwise the system connection string is used. Callers pair
        /// ConnectionChange(true) with a plain ConnectionChange() in finally, so later work goes
        /// back to the system database.
        /// </summary>
        void ConnectionChange(bool Ischange = false)
        {
            try
            {
                string con = string.Empty;
                if (Ischange)
                {
                    // With a null or empty ListBusinesses, con stays empty and the new instance
                    // gets an empty connection string. If no entry matches the label, Find returns
                    // null, reading Conexion throws, and the error is rethrown below with this
                    // method's name.
                    if (this.ListBusinesses != null && this.ListBusinesses.Count > 0)
                    {
                        con = this.ListBusinesses.Find(x => x.RazonSocial == this.ProyectolabelControl.Text).Conexion;

                    }
                    this.m_gMaestraBAL = new CLS_gMaestraSAT_BAL() { ConnectionString = con};
                }
                else
                {
                    this.m_gMaestraBAL = new CLS_gMaestraSAT_BAL() { ConnectionString = CONFIG.SystemConnectionString };
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ConnectionChange:{0}", ex.Message));
            }
        }
        private void ctrL_GeneralAgrupaciones1_FocuserRowChanged(object sender, EventArgs e)
        {

        }
        /// <summary>
        /// Shows Total, Subtotal and Iva as en-US currency with two decimals, while other columns
        /// keep their default text. Pattern 14 puts negative amounts in parentheses with a space
        /// after the symbol, so -1234.5 shows as ($ 1,234.50).
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            // A new culture and format are built for every cell, and the text is formatted before
            // the column name is checked.
            NumberFormatInfo numberFormatInfo = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            numberFormatInfo.CurrencyNegativePattern = 14;
            string str = string.Format(numberFormatInfo, "{0:c2}", new object[] { e.Value });
            if (e.Column.FieldName == "Total" ||
                e.Column.FieldName == "Subtotal" ||
                e.Column.FieldName == "Iva" )
            {
                e.DisplayText = str;
            }
        }


        /// <summary>
        /// Runs only when no other guarded handler is active. The event flag, the cursor and the
        /// status message are restored in finally. Errors are shown in a message box and do not
        /// cancel the close.
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Guardando el layout del grid principal...");
                    new CLS_xtraGridControl();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Sets up the form on load. It creates a fresh m_gMaestraBAL on its default connection,
        /// attaches the check-mark selection to ImportGrid1View, and runs loadActualDate, the grid
        /// setup and LoadUserPermissions. It then wires the two background callbacks and fills the
        /// project list with every project checked. callback must exist before the search button is
        /// used, because SearchSimpleButton_Click reads callback.ThreadToRun without a null check.
        /// Any failure is shown in a message box, and the form still opens.
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    this.m_IsCancelledVisible = false;
                    this.IsSplashVisible = true;
                    SetProgramMessage("Cargando información");
                    TempGridCheckMarkSelection = new GridCheckMarksSelection(ImportGrid1View);
                    this.FormNameBarStaticItem.Caption = this.Name;
                    loadActualDate();
                    new CLS_xtraGridControl();

                    ImportGrid1View.BestFitColumns();
                    LoadUserPermissions();
                    
					this.ImportGrid1View.Columns["CheckMarkSelection"].VisibleIndex = 0;
                    
                    // callback runs the search and paging threads and reports through
                    // Callback_GralCallBack. callback2 reports to Callback_GralCallBackExcel, so
                    // work started through it has its own completion handler.
                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);
                    callback2 = new CLS_BackgroundCallBack();
                    callback2.GralCallBack += new EventHandler<CLS_BackgroundResponse>(this.Callback_GralCallBackExcel);
                    LoadingSplash = new CTRL_LoadingSplash(this);
                    NumPag = 25000;
                    this.GetProyectList();
                    this.ProyectcheckedComboBoxEdit.CheckAll();

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    base.bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Runs its guarded block only on the first activation, while bStart is still set. bStart
        /// is then cleared, so later activations do nothing. The try block is empty, so the first
        /// activation only flips the flags.
        /// </summary>
        private void xANC110010_Activated(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    { }
                    finally
                    {
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }
        /// <summary>
        /// Starts a new search unless callback's worker thread is still alive; in that case the
        /// click does nothing. The page labels are reset, and DoEvents lets them repaint before the
        /// checks. Validation failures are thrown and end up in the message box below, which also
        /// shows the stack trace.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                if (callback.ThreadToRun == null || !callback.ThreadToRun.IsAlive)
                {
                    this.PagActuallabelControl.Text = "0";
                    this.UltimaPaglabelControl.Text = "0";
                    System.Windows.Forms.Application.DoEvents();
                    if (this.AnioSpinEdit.EditValue == null || this.MonthComboBoxEdit.EditValue == null)
                    {
                        throw new Exception("Debe establecer un rango de fecha");
                    }
                    // A start date in 2010 is refused while 2011-01-01 is accepted. A start date
                    // after the end date is also refused, but equal dates pass.
                    if (this.AnioSpinEdit.DateTime.Year < 2011)
                    {
                        throw new Exception("Debe establecer un año superior al 2010");
                    }
                    if (AnioSpinEdit.DateTime > MonthComboBoxEdit.DateTime)
                    {
                        throw new Exception("Fecha inicial no puede ser mayor a la final");
                    }

                    ImportGrid2Control1.DataSource = null;
                    ImportGrid2Control1.RefreshDataSource();

                    // The accepted range is kept in LastDateInit and LastDateEnd before the query
                    // starts.
                    LastDateInit = AnioSpinEdit.DateTime;
                    LastDateEnd = MonthComboBoxEdit.DateTime;
                    
                    var finicial = this.AnioSpinEdit.DateTime.ToString("yyyy/MM/dd");
                    var ffinal = this.MonthComboBoxEdit.DateTime.ToString("yyyy/MM/dd");
                    
                    // Each search starts from a new BAL on its default connection.
                    this.m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    var Origen = !string.IsNullOrEmpty(this.OrigencheckedComboBoxEdit.Text) ? this.OrigencheckedComboBoxEdit.Text : string.Empty;
                    var RfcEmisor = this.RFCEMISORtextEdit.Text.ToString();
                    var RFCReceptor = this.RFCRECEPTORtextEdit.Text.ToString();
                    var FolioFiscal = this.FOLIOFISCALtextEdit.Text.ToString();
                    // When no projects were loaded, nothing is queried. The controls stay enabled.
                    if (ProyectcheckedComboBoxEdit.Properties.Items.Count > 0)
                    {
                        this.ControlsFalse();
                        // With no project checked, every project is checked so the search covers
                        // them all. Proyecto is read after this, so the thread receives the full
                        // list.
                        if (string.IsNullOrEmpty(ProyectcheckedComboBoxEdit.Text))
                        {
                            ProyectcheckedComboBoxEdit.CheckAll();
                        }
                        var Proyecto = ProyectcheckedComboBoxEdit.Text;
                        // Only the values captured above reach the worker thread. GetPaginas runs
                        // there while the controls stay disabled.
                        callback.RunMethod(new Thread(() =>
                            {
                                this.GetPaginas(finicial, ffinal, Origen, RfcEmisor, RFCReceptor, FolioFiscal, Proyecto);
                            }));
                    }


                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        #region "Dev_Methods"
        /// <summary>
        /// Asks the SAT for the current status of each loaded invoice, one at a time on the calling
        /// thread. Each answer is stored with today's date through UpdateStatus. A wait form shows
        /// progress, and DoEvents keeps the window painting between calls. Each row is saved as
        /// soon as it is checked, so rows finished before a failure keep their new status. The
        /// failure is rethrown with its message only.
        /// </summary>
        public void ValidatedInSAT()
        {
            CLS_gMaestraSAT_DAL oBal = new CLS_gMaestraSAT_DAL();
            CLS_ComprobanteBAL _Comprobante = new CLS_ComprobanteBAL();
            var TotalC = 0;
            var TotalV = 0;
            var TotalX = 0;
            try
            {
                if (this.m_gMaestraList.Count == 0)
                {
                    MessageBox.Show("No se encontraron facturas para validar.");
                    return;
                }
                if (this.m_gMaestraList.Count > 0)
                {
                    for (int fila = 0; fila <= (this.m_gMaestraList.Count - 1); fila++)
                    {
                        //set SplashScreen
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }
                        // The counter is one-based, so the first row shows "Validando: 1 de N".
                        this.splashScreenManager1.SetWaitFormDescription(string.Format("Validando: {0} de {1}", (fila + 1).ToString(), this.m_gMaestraList.Count.ToString()));
                        System.Windows.Forms.Application.DoEvents();
                        
                        string m_strResultadoValidacion = this.m_gMaestraList[fila].EstatusSAT;
                        // An invoice already marked CANCELADO is not queried again, and its stored
                        // status is counted as is.
                        if (this.m_gMaestraList[fila].EstatusSAT != "CANCELADO")
                        {
                            m_strResultadoValidacion = _Comprobante.EstatusAnteSAT(this.m_gMaestraList[fila].RFCEmisor, this.m_gMaestraList[fila].RFCReceptor, Convert.ToDouble(this.m_gMaestraList[fila].Total), this.m_gMaestraList[fila].uuid);
                        }
                        // Every answer that is neither VIGENTE nor CANCELADO counts as not found.
                        // For example, three rows answering VIGENTE, CANCELADO and any other text
                        // give TotalV 1, TotalC 1 and TotalX 1.
                        if (m_strResultadoValidacion == "VIGENTE")
                        {
                            TotalV = TotalV + 1;
                        }
                        else if (m_strResultadoValidacion == "CANCELADO")
                        {
                            TotalC = TotalC + 1;
                        }
                        else
                        {
                            TotalX = TotalX + 1;
                        }
                        this.m_gMaestraList[fila].EstatusSAT = m_strResultadoValidacion;
                        // FechaUltSAT stores today's date as text, in the current culture's short
                        // date format.
                        this.m_gMaestraList[fila].FechaUltSAT = DateTime.Now.ToShortDateString();
                        oBal.UpdateStatus(this.m_gMaestraList[fila]);
                    } // Cierra For
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                    MessageBox.Show(
                     "El proceso de valicación ha finalizado, se encontraron: " + Environment.NewLine +
                     TotalV.ToString() + " comprobantes vigentes en SAT." + Environment.NewLine +
                     TotalC.ToString() + " comprobantes cancelados en SAT." + Environment.NewLine +
                      TotalX.ToString() + " comprobantes NO encontrados en el SAT." + Environment.NewLine +
                     "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " + Environment.NewLine +
                       TotalC.ToString() + " comprobantes cancelados en SAT." + Environment.NewLine +
                        TotalC.ToString() + " comprobantes cancelados en el Sistema." + Environment.NewLine, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                resizeColumn();

            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ValidatedInSAT: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Returns the text between the quotes that follow the first case-insensitive match of
        /// param anywhere in the XML string. Null, blank or unmatched input gives an empty string.
        /// Because param includes the equals sign, the attribute must have no space before it.
        /// Example: for the text Total="5" MetodoPago="PUE" and param MetodoPago=, mPos points at
        /// the M. The first quote in tmp is at 11, so mPosi is 12. The next quote is 3 further on,
        /// so PUE is returned.
        /// </summary>
        public string getvalue(string xml, string param)
        {
            if (xml == null || xml.Trim() == "")
            {
                return "";
            }
            // Matching runs on upper-cased copies, but the position is used to cut the original
            // string, so the value keeps its own case.
            int mPos = xml.ToUpper().IndexOf(param.ToUpper());

            if (mPos < 0)
            {
                return "";
            }

            string tmp = xml.Substring(mPos);

            // Positions are relative to tmp, which starts at the match, so mPos + mPosi is the
            // value's start in xml. The value runs to the next double quote. With no closing
            // quote, mPosf is -1 and Substring throws.
            int mPosi = tmp.IndexOf("\"") + 1;

            int mPosf = tmp.Substring(mPosi).IndexOf("\"");

            return xml.Substring(mPos + mPosi, mPosf);
        }
        #endregion

        /// <summary>
        /// Opens the XML viewer for exactly one checked row; no selection, several rows or
        /// select-all raise the message instead. The row's ID column picks the entity, and the
        /// entity and its XML are loaded through the project connection. An empty or whitespace XML
        /// is refused before the dialog opens. The using block disposes the dialog after it closes.
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false; Cursor = Cursors.WaitCursor;
                try
                {
                    ConnectionChange(true);
                    if (TempGridCheckMarkSelection != null && (TempGridCheckMarkSelection.SelectedCount == 1) && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        using (xANV100010 m_Frm = new xANV100010())
                        {
                            CLS_gMaestraInfo m_gMaestra = ((CLS_gMaestraBAL)(m_gMaestraBAL)).GetEntityObjects(Convert.ToInt32((((System.Data.DataRowView)(TempGridCheckMarkSelection.GetSelectedRow(0))).Row["ID"])));

                            m_gMaestra.XML = m_gMaestraBAL.GetXML(m_gMaestra.ID);
                            if (string.IsNullOrEmpty(m_gMaestra.XML) ||
                                string.Compare(m_gMaestra.XML.Trim(), string.Empty, true) == 0)
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }
                            m_Frm.gMaestraInfo = m_gMaestra;
                            m_Frm.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                    resizeColumn();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // The selection is cleared and m_gMaestraBAL goes back to the system
                    // connection on every path.
                    bEnableEvents = true; Cursor = Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                    ConnectionChange();
                }
            }
        }
        /// <summary>
        /// Clears the result grid whenever the focused grouping row changes.
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            try
            {
                this.ImportGrid2Control1.DataSource = null;

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Fills the unbound tax columns named in columnasNuevas from dtFacturasImpuestos. The
        /// row's second field is used as the invoice ID; in the table lsttogrid builds, that is the
        /// ID column. The first tax row with that ID and an IMP equal to the column name gives the
        /// value. With no match, or no tax table, e.Value is left unset.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName))
            {
                if (e.IsGetData)
                {
                    if (((System.Data.DataRowView)e.Row).Row.ItemArray != null && ((System.Data.DataRowView)e.Row).Row.ItemArray.Length > 0)
                    {


                        if (dtFacturasImpuestos != null)
                        {
                            if (dtFacturasImpuestos.Rows.Count > 0)
                            {
                                // The filter is built as text, for example ID=42 AND IMP='IVA' for
                                // an IVA column, so a numeric ID is compared as a number.
                                System.Data.DataRow[] _dr = dtFacturasImpuestos.Select(string.Format("ID={0} AND IMP='{1}'", ((System.Data.DataRowView)e.Row).Row.ItemArray[1], e.Column.FieldName.Trim()));

                                if (_dr.Length > 0)
                                {
                                    var _impuesto = Convert.ToDouble(_dr[0]["IMPORTE"].ToString());
                                    e.Value = _impuesto;
                                }
                            }
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Converts an amount with the exchange rate and gives it the sign for its origin and type.
        /// Amounts already marked SeConvirtioMXN come back unchanged. The rate is first forced to 1
        /// when it is 0, 1, 10, 100 or 1000, or when the currency is in MonedasList. That rate is
        /// written back to _gInfo, so the caller's object changes.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {
            if (_gInfo.SeConvirtioMXN)
            {
                return _value;
            }

            _gInfo.TipoDeCambio = (_gInfo.TipoDeCambio == 0.0 || _gInfo.TipoDeCambio == 1 || _gInfo.TipoDeCambio == 10 || _gInfo.TipoDeCambio == 100 || _gInfo.TipoDeCambio == 1000 || (_gInfo.Moneda != null && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper()))) ? 1 : _gInfo.TipoDeCambio;

            // && binds tighter than ||, so this means (Clientes and ingreso) or (Proveedores and
            // egreso), compared case-sensitively. These cases keep the value's sign; for example,
            // 100 at rate 20 gives 2000.
            if (string.Equals(_gInfo.Origen.Trim(), "Clientes") && string.Equals(_gInfo.TipoComprobante, "ingreso") || string.Equals(_gInfo.Origen.Trim(), "Proveedores") && string.Equals(_gInfo.TipoComprobante, "egreso"))
            {
                _value = (_value * _gInfo.TipoDeCambio);
            }
            else if (string.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina", true) == 0 && string.Compare(_gInfo.TipoComprobante, "egreso", true) == 0)
            {
                _value = ((_value * _gInfo.TipoDeCambio) * -1);
            }
            else
            {
                // Every other case gives a result that is negative or zero. For example, 100 at
                // rate 20 gives -2000, and -100 also gives -2000.
                _value = _value < 0.0 ? (_value * _gInfo.TipoDeCambio) : (_value * _gInfo.TipoDeCambio) * -1;
            }
            return _value;
        }

        /// <summary>
        /// Prints all checked invoices in one report run, and does nothing when none are checked.
        /// The report is chosen from the first checked row alone: GetRecibosSAT when its Origen is
        /// Recibos de Nómina, otherwise GetComprobantesSAT. For each checked row that has a
        /// comprobante record, a QR code is built and stored under the fixed user key 99. The
        /// report then runs on the system connection with the joined IDs as its filter.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false; Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && (TempGridCheckMarkSelection.SelectedCount > 0))
                    {
                        this.ConnectionChange(true);
                        var m_gMaestra = ((CLS_gMaestraBAL)(m_gMaestraBAL)).GetEntityObjects(Convert.ToInt32((((System.Data.DataRowView)(TempGridCheckMarkSelection.GetSelectedRow(0))).Row["ID"])));
                        var elBAL = new CLS_ReportBAL();
                        CLS_ReportInfo m_Report = null;
                        if (string.Equals(m_gMaestra.Origen.Trim(), "Recibos de Nómina"))
                        {
                             m_Report = elBAL.GetReport("GetRecibosSAT");
                        }
                        else
                        {
                            m_Report = elBAL.GetReport("GetComprobantesSAT");
                        }
                            
                        if (m_Report == null)
                        {
                            throw new Exception("No se ha encontrado el reporte.");
                        }

                        System.Collections.ArrayList _array = new System.Collections.ArrayList();
                        string mFilter = string.Empty;

                        CLS_QRCodeBAL _qrcodeBAL = new CLS_QRCodeBAL();
                        int _userID = 99;
                        CLS_gComprobanteInfo _gComprobanteInfo;
                        CLS_gComproanteSAT_BAL gComprobanteBAL = new CLS_gComproanteSAT_BAL();

                        // IDs are joined with commas in selection order. For example, rows 12, 15
                        // and 20 give the filter 12,15,20, which is added as the only report
                        // parameter.
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; ++i)
                        {
                            m_gMaestra = ((CLS_gMaestraBAL)(m_gMaestraBAL)).GetEntityObjects(Convert.ToInt32((((System.Data.DataRowView)(TempGridCheckMarkSelection.GetSelectedRow(i))).Row["ID"])));
                            if (string.IsNullOrEmpty(mFilter))
                            {
                                mFilter = m_gMaestra.ID.ToString();
                            }
                            else
                            {
                                mFilter = string.Format("{0},{1}", mFilter, m_gMaestra.ID);;
                            }

                            _gComprobanteInfo = ((CLS_gComprobanteBAL)gComprobanteBAL).GetEntityObject(m_gMaestra.ID);
                            if (_gComprobanteInfo != null)
                            {
                                _qrcodeBAL.BuildAndInsertQRCode(_userID, m_gMaestra.ID, m_gMaestra.Total, m_gMaestra.TipoDeCambio, m_gMaestra.VersionCFDI,
                                    _gComprobanteInfo.SelloCFD, m_gMaestra.RFCEmisor, m_gMaestra.RFCReceptor, m_gMaestra.uuid, 2);
                            }
                        }

                        _array.Add(mFilter);

                        CLS_Report reporte = new CLS_Report();
                        reporte.connectionString = CONFIG.SystemConnectionString;
                        reporte.PerformReport(m_Report.Id, _array, 0);
                        // The QR codes are deleted with the same user key and filter used for the
                        // inserts, and only after PerformReport returns.
                        _qrcodeBAL.DeleteQRCode(_userID, mFilter);
                    }
                    resizeColumn();
                    TempGridCheckMarkSelection.ClearSelection();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true; Cursor = Cursors.Default;
                    ConnectionChange();
                }
            }
        }
    }
}
