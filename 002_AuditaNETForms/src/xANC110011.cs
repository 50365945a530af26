/*
 * Lists imported tax receipts for a date range, filtered by the origins the user may see, and
 * offers actions on the checked rows: view, print, download XML or PDF, SAT validation,
 * cancellation and regrouping. Load sets up the business object, the check-mark selection, the
 * default dates and a quoted origin list kept in OrigenlabelControl.Text. Search fetches records
 * for the two date editors, filters them by that list and by cancelled state, keeps an unfiltered
 * copy, and hands the working list to lsttogrid. lsttogrid builds a DataTable for the grid and
 * adds one unbound column per tax, filled from dtFacturasImpuestos. Handlers such as Search, the
 * viewers and the downloads use bEnableEvents as a re-entry flag: they clear it on entry and set
 * it back in finally.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using DevExpress.XtraGrid.Columns;
using System.Diagnostics;
using System.IO;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.XPath;
using CrystalDecisions.CrystalReports.Engine;
using System.Globalization;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;
using LORVAVEX.EVRERA.Classes;

namespace AuditaNET.Forms
{
    public partial class xANC110011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Private Members

        /// <summary>
        /// Working list behind the grid. After Search it holds the permitted records, minus
        /// cancelled ones while m_IsCancelledVisible is false. SAT validation writes status changes
        /// into these objects in place, and lsttogrid reads from it.
        /// </summary>
        private List<CLS_gMaestraInfo> m_gMaestraList;
        /// <summary>
        /// Replaced by a new instance in Load, Search and the XML viewer. The print, download,
        /// grouping and cancel handlers use whichever instance is current, so they depend on Load
        /// having run first.
        /// </summary>
        CLS_gMaestraSAT_BAL m_gMaestraBAL;

        /// <summary>
        /// Check-mark selector attached to ImportGrid1View in Load. The action handlers read the
        /// record IDs of the checked rows from it, through the "ID" column of the bound DataTable.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;

        public int SesionId { get; set; }
        DataTable dtImpuestos = new DataTable();
        /// <summary>
        /// Collects the rows returned by GetTaxes through Merge every time taxes load. The
        /// unbound-column handler looks up ID and IMP pairs here and takes the first matching row.
        /// </summary>
        DataTable dtFacturasImpuestos = new DataTable();
        /// <summary>
        /// Field names of the tax columns lsttogrid added. The unbound-data handler fills only
        /// columns whose name is in this list. Names are appended on every tax load, but the
        /// handler only tests membership, so repeats don't change its result.
        /// </summary>
        List<String> columnasNuevas = new List<String>();
        /// <summary>
        /// Currency codes that ToCurrency treats as local. It compares against them after Trim and
        /// ToUpper and forces the exchange rate to 1 for a match.
        /// </summary>
        private string[] MonedasList = new string[] { "MXN", "PESOS" };
        /// <summary>
        /// Set to false in Load and flipped by ShowCancelledbarButtonItem. While false, Search and
        /// the toggle drop records whose Cancelado is true.
        /// </summary>
        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// Set to true in Load. Decides whether Search opens and closes the wait form. lsttogrid,
        /// the PDF export and the validation loop open it without checking this flag.
        /// </summary>
        public bool IsSplashVisible { get; set; }

        #endregion

        #region Constructors

        public xANC110011()
        {
            // Only builds the designer controls. The data state (business object, selection,
            // dates, permissions) is set up in the Load handler.
            InitializeComponent();
        }

        #endregion

        #region Private Methdos

        /// <summary>
        /// Sets the start editor to the first day of the current month at midnight and the end
        /// editor to the current date and time. For example, on the 17th the range runs from the
        /// 1st to the current moment on the 17th.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            MonthComboBoxEdit.DateTime = DateTime.Now;

            // bEnableEvents is left false on return. When this runs from Load, Load's finally
            // block sets it back to true.
            bEnableEvents = true;
            bEnableEvents = false;
        }

        /// <summary>
        /// Range of the last search. It is recorded before the fetch, so it is set even if the
        /// fetch then throws. ShowCancelledbarButtonItem compares it with the editors to decide
        /// whether it can re-filter in memory.
        /// </summary>
        DateTime? LastDateInit, LastDateEnd;
        /// <summary>
        /// Copy of the permitted records taken before the cancelled filter, so the
        /// show/hide-cancelled toggle can rebuild the working list without querying again.
        /// </summary>
        private List<CLS_gMaestraInfo> m_gMaestraListAux;

        /// <summary>
        /// Re-runs Load and then Search. The flag is set true first so both guarded handlers
        /// actually run. Load resets the editors to the current month and hides cancelled records,
        /// so the reload searches that range, not the one the user had entered. Callers are guarded
        /// handlers whose finally blocks restore the flag after this leaves it false.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;
            xANC110010_Load(this, new EventArgs());
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Restores the grid layout from an XML file in the working directory. If the file is
        /// missing, it is first written from an embedded resource. Nómina receipts use Recibo1.xml;
        /// other origins use Factura11.xml.
        /// </summary>
        private void verifyGridLayout(string origen,string tipoComprobante)
        {
            string dir = System.Environment.CurrentDirectory;
            string fileOpttionRNI = Path.Combine(dir, "Recibo1.xml");
            string fileOptionCE = Path.Combine(dir, "Factura11.xml");
            XmlDocument doc = new XmlDocument();
            // The origin is trimmed but compared case-sensitively. Trimming the literal changes
            // nothing.
            if (string.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
            {
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(fileOpttionRNI))
                    {
                        doc.LoadXml(Properties.Resources.Recibo);
                        doc.Save(fileOpttionRNI);
                    }
                }
                else
                {
                    if (!File.Exists(fileOpttionRNI))
                    {
                        doc.LoadXml(Properties.Resources.Recibo);
                        doc.Save(fileOpttionRNI);
                    }
                }
                this.ImportGrid1View.RestoreLayoutFromXml(fileOpttionRNI);
            }
            else 
            {
                // Both branches write the same path, Factura11.xml, so the branch that runs while
                // the file is missing decides its contents for every later call, whatever the
                // receipt type.
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(fileOptionCE))
                    {
                        doc.LoadXml(Properties.Resources.FacturaEgreso);
                        doc.Save(fileOptionCE);
                    }
                    this.ImportGrid1View.RestoreLayoutFromXml(fileOptionCE);
                }
                else
                {
                    if (!File.Exists(fileOptionCE))
                    {
                        doc.LoadXml(Properties.Resources.FacturaIngreso);
                        doc.Save(fileOptionCE);
                    }
                    this.ImportGrid1View.RestoreLayoutFromXml(fileOptionCE);
                }
            }
        }

        /// <summary>
        /// Lighter layout switch by origin. Nómina restores the embedded receipt layout from memory
        /// without touching disk. Clientes shows the receptor columns and hides the emisor ones,
        /// and Proveedores does the reverse. Any other value leaves the columns as they are. The
        /// origin is not trimmed here.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
           
            if (string.Equals(origen, "Recibos de Nómina".Trim()))
            {
                // The resource string is turned into UTF-8 bytes in a MemoryStream, so
                // RestoreLayoutFromStream can read it directly and no file is written.
                Stream streamRecibo = new MemoryStream(Encoding.UTF8.GetBytes(Properties.Resources.Recibo));
                streamRecibo.Seek(0, SeekOrigin.Begin);
                this.ImportGrid1View.RestoreLayoutFromStream(streamRecibo);
            }
            else if (string.Equals(origen, "Clientes".Trim()))
            {
                RFCEmisorGridColumn.Visible = false;
                RazonSocialEmisorGridColumn.Visible = false;
                RFCReceptorGridColumn.Visible = true;
                RazonSocialReceptorGridColumn.Visible = true;
            }
            else if (string.Equals(origen, "Proveedores".Trim()))
            {
                RFCEmisorGridColumn.Visible = true;
                RazonSocialEmisorGridColumn.Visible = true;
                RFCReceptorGridColumn.Visible = false;
                RazonSocialReceptorGridColumn.Visible = false;
            }
        }

        /// <summary>
        /// Builds the permitted origins as a comma-separated list of single-quoted names in the
        /// hidden OrigenlabelControl. Search later strips the quotes and splits on commas. For
        /// example, permissions true, false, true give "'Clientes','Recibos de Nómina'". If the
        /// permission object is null the text stays empty; Split then yields one empty entry, so
        /// Search keeps only records whose Origen is an empty string.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                OrigenlabelControl.Text = string.Empty;
                CLS_PermissionBAL permission = new CLS_PermissionBAL();
                CLS_PERMISOS permisos = permission.GetUserPermissionsOverAuditaNet();
                

                if (permisos != null)
                {
                    // Index 0 grants Clientes, 1 grants Proveedores and 2 grants Recibos de
                    // Nómina. A comma is added only when the text already holds a name, so the
                    // list has no leading separator.
                    if (permisos[0])
                                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                    if (permisos[1])
                                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                    if (permisos[2])
                                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                }
            }
            catch (Exception ex)
            {
                // On failure the label keeps whatever names were appended before the exception, so
                // Search filters with that partial list.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        private void ctrL_GeneralAgrupaciones1_FocuserRowChanged(object sender, EventArgs e)
        {
        }

        #endregion

        #region Form Events

        /// <summary>
        /// Overrides the cell text of the Total, Subtotal and Iva columns with en-US currency
        /// formatting, which fixes the symbol and separators regardless of the machine's culture.
        /// For example, 1234.5 shows as $1,234.50. CurrencyNegativePattern is overridden to choose
        /// how negative amounts appear. The string is formatted for every cell, but only these
        /// three columns use it.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventArgs e)
        {
            NumberFormatInfo nfi = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            nfi.CurrencyNegativePattern = 14;
            string val = string.Format(nfi, "{0:c2}", e.Value);
               if (e.Column.FieldName == "Total" ||
                e.Column.FieldName == "Subtotal" ||
               e.Column.FieldName == "Iva")
                {
                    e.DisplayText = val;
                }
        }

        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {

            // Runs only while no other guarded handler holds the flag. The finally block restores
            // the flag, the cursor and the status line even if the body throws.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;

                    SetProgramMessage("Guardando el layout del grid principal...");
                    
                     CLS_xtraGridControl xtra = new CLS_xtraGridControl();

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

        private void xANC110010_Load(object sender, System.EventArgs e)
        {
            // Guarded so a reload triggered from inside another handler runs only when that
            // handler first sets the flag to true.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    
                    m_IsCancelledVisible = false;
                    IsSplashVisible = true;

                    SetProgramMessage("Cargando información");

                    // Each run of Load attaches a new check-mark selector to the view, so
                    // reloadData also drops any rows that were checked.
                    TempGridCheckMarkSelection = new GridCheckMarksSelection(this.ImportGrid1View);

                    FormNameBarStaticItem.Caption = this.Name;

                    // Must run before Search so both editors hold values and the date checks pass.
                    loadActualDate();

                    CLS_xtraGridControl xtra = new CLS_xtraGridControl();

                    ImportGrid1View.BestFitColumns();

                    // Must come before any Search, because Search filters the fetched records by
                    // the origin list this writes to the label.
                    LoadUserPermissions();

                    }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        private void xANC110010_Activated(object sender, EventArgs e)
        {
            // bStart is cleared on the first activation, so later activations skip this block. The
            // try body is empty, so the only effects are clearing bStart and putting bEnableEvents
            // back to true.
            if (bStart)
            {
                bStart = false;

                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    try
                    {

                    }
                    finally
                    {
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }

        /// <summary>
        /// Validates the date range, fetches the records, filters them by permission and cancelled
        /// state, and rebuilds the grid. Validation failures are thrown and then shown by the catch
        /// block, so a bad range ends in a message box with the grid untouched.
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    if (IsSplashVisible)
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                    }
                    // Lets the wait form paint before the blocking fetch starts on the UI thread.
                    Application.DoEvents();

                    if (((AnioSpinEdit.EditValue == null) ||
                        (MonthComboBoxEdit.EditValue == null)))
                    {
                        throw new System.Exception("Debe establecer un rango de fecha");
                    }

                    // The start year must be 2011 or later, and the start date must not come after
                    // the end date.
                    if (AnioSpinEdit.DateTime.Year < 2011)
                    {
                        throw new System.Exception("Debe establecer un año superior al 2010");
                    }

                    if (AnioSpinEdit.DateTime > MonthComboBoxEdit.DateTime)
                    {
                        throw new System.Exception("Fecha inicial no puede ser mayor a la final");
                    }


                    // The grid is emptied before the fetch, so if the fetch throws the user sees
                    // no rows rather than old results.
                    ImportGrid2Control1.DataSource = null;
                    ImportGrid2Control1.RefreshDataSource();

                    LastDateInit = AnioSpinEdit.DateTime;
                    LastDateEnd = MonthComboBoxEdit.DateTime;

                    if (IsSplashVisible)
                        splashScreenManager1.SetWaitFormDescription("Obtener información del rango seleccionado...");

                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();

                    // The end date is moved forward one day so a date-only end value, which is
                    // midnight, still reaches records timestamped later that day. All three
                    // origins are requested; the per-user filter is applied afterwards.
                    m_gMaestraList = m_gMaestraBAL.GetEntityObjectsByFechas2(AnioSpinEdit.DateTime, MonthComboBoxEdit.DateTime.AddDays(1), new CLS_gMaestraSATFieldNames(), "Clientes,Proveedores,Recibos de Nómina");

                    CLS_GeneralConfig_BAL configBAL = new CLS_GeneralConfig_BAL();
                    CLS_GeneralConfig_Info configInfo = configBAL.GetGeneralConfigInfo();

                    // _calcISH takes MostrarImpuestosSum only when the config exists and
                    // MostrarImpuestos is on; otherwise it stays false.
                    bool _calcISH = false;

                    if (configInfo != null)
                    {
                        if (configInfo.MostrarImpuestos)
                        {
                            _calcISH = configInfo.MostrarImpuestosSum;
                        }

                    }

                    // With a null or empty result, lsttogrid is not called: the grid stays empty,
                    // taxes are not loaded, and m_gMaestraListAux keeps the previous search's
                    // records.
                    if (m_gMaestraList != null && m_gMaestraList.Count > 0)
                    {
                        List<String> perms = new List<string>();
                        var dataPermissions = OrigenlabelControl.Text;
                        // Turns "'Clientes','Proveedores'" into the entries Clientes and
                        // Proveedores. FindAll then keeps records whose Origen matches an entry
                        // exactly.
                        perms = dataPermissions.Replace("'", "").Split(',').ToList();
                        m_gMaestraList = m_gMaestraList.FindAll(x => perms.Contains(x.Origen));
                        // The copy is taken after the permission filter but before the cancelled
                        // filter, so the toggle can restore cancelled rows from it.
                        m_gMaestraListAux = new List<CLS_gMaestraInfo>(m_gMaestraList);

                        if (!m_IsCancelledVisible)
                        {
                            m_gMaestraList = m_gMaestraList.FindAll(x => !x.Cancelado);
                        }
                    

                        lsttogrid();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // lsttogrid may already have closed the wait form, so it is closed here only
                    // if it is still visible.
                    if (IsSplashVisible)
                    {
                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.CloseWaitForm();
                        }
                    }
                    bEnableEvents = true;
                    SetProgramMessage("");
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Builds a fresh DataTable with one row per record in m_gMaestraList and binds it to the
        /// grid. With loadTaxes true, it also fetches tax amounts for the editor dates, adds one
        /// currency column per distinct tax name and reorders those columns. With false, as used by
        /// the cancelled toggle and SAT validation, the existing tax columns and
        /// dtFacturasImpuestos are reused. The "ID" column must stay second, because the unbound
        /// handler reads ItemArray[1].
        /// </summary>
        private void lsttogrid(bool loadTaxes = true)
        {
            DataTable dtImportGrid1 = new DataTable();
            dtImportGrid1.Columns.Add("Origen", typeof(string));
            dtImportGrid1.Columns.Add("ID", typeof(string));
            dtImportGrid1.Columns.Add("RFCReceptor", typeof(string));
            dtImportGrid1.Columns.Add("RazonSocialReceptor", typeof(string));
            dtImportGrid1.Columns.Add("RFCEmisor", typeof(string));
            dtImportGrid1.Columns.Add("RazonSocialEmisor", typeof(string));
            dtImportGrid1.Columns.Add("FechaFacturacion", typeof(string));
            dtImportGrid1.Columns.Add("FechaTimbrado", typeof(string));
            dtImportGrid1.Columns.Add("UUID", typeof(string));
            dtImportGrid1.Columns.Add("Serie", typeof(string));
            dtImportGrid1.Columns.Add("Folio", typeof(string));
            dtImportGrid1.Columns.Add("TipoComprobante", typeof(string));
            dtImportGrid1.Columns.Add("Subtotal", typeof(Double));
            dtImportGrid1.Columns.Add("Descuento", typeof(Double));
            dtImportGrid1.Columns.Add("ImporteBase", typeof(Double));
            dtImportGrid1.Columns.Add("TotalImpuestosTrasladados", typeof(Double));
            dtImportGrid1.Columns.Add("TotalImpuestosRetenidos", typeof(Double));
            dtImportGrid1.Columns.Add("Total", typeof(Double));
            dtImportGrid1.Columns.Add("Moneda", typeof(string));
            dtImportGrid1.Columns.Add("TipoCambio", typeof(string));
            dtImportGrid1.Columns.Add("EstatusSAT", typeof(string));
            dtImportGrid1.Columns.Add("FechaIniSAT", typeof(string));
            dtImportGrid1.Columns.Add("FechaUltSAT", typeof(string));
            dtImportGrid1.Columns.Add("MetodoDePago", typeof(string));
            dtImportGrid1.Columns.Add("FormaDePago", typeof(string));
            dtImportGrid1.Columns.Add("CondicionesDePago", typeof(string));
            dtImportGrid1.Columns.Add("VersionCFDI", typeof(string));
            dtImportGrid1.Columns.Add("IsValid", typeof(bool));
            dtImportGrid1.Columns.Add("Cancelado", typeof(bool));
            dtImportGrid1.Columns.Add("Sindicalizado", typeof(string));

            foreach (var gInfo in m_gMaestraList)
            {
                DataRow dr = dtImportGrid1.NewRow();

                // If a field throws, the catch is empty and the row is still added, with every
                // later field left as DBNull. One bad record therefore shows partly blank instead
                // of stopping the load.
                try
                {
                    dr["Origen"] = gInfo.Origen;
                    dr["ID"] = gInfo.ID;
                    dr["RFCReceptor"] = gInfo.RFCReceptor;
                    dr["RazonSocialReceptor"] = gInfo.RazonSocialReceptor;
                    dr["RFCEmisor"] = gInfo.RFCEmisor;
                    dr["RazonSocialEmisor"] = gInfo.RazonSocialEmisor;
                    dr["FechaFacturacion"] = gInfo.FechaFacturacion;
                    dr["FechaTimbrado"] = gInfo.FechaTimbrado;
                    dr["UUID"] = gInfo.uuid;
                    dr["Serie"] = gInfo.Serie;
                    dr["Folio"] = gInfo.Folio;
                    dr["TipoComprobante"] = gInfo.TipoComprobante;
                    dr["Subtotal"] = gInfo.Subtotal;
                    dr["Descuento"] = gInfo.Descuento;
                    // Derived as Subtotal minus Descuento. For example, 1000 - 50 gives 950.
                    dr["ImporteBase"] = gInfo.Subtotal - gInfo.Descuento;
                    // The amount is read from the attribute text of the raw XML; a missing or
                    // blank attribute gives 0. For example, TotalImpuestosTrasladados="160.00"
                    // gives 160.
                    dr["TotalImpuestosTrasladados"] = !string.IsNullOrWhiteSpace(getvalue(gInfo.XML, "TotalImpuestosTrasladados=")) ? Convert.ToDouble(getvalue(gInfo.XML, "TotalImpuestosTrasladados=")) : 0;
                    dr["TotalImpuestosRetenidos"] = !string.IsNullOrWhiteSpace(getvalue(gInfo.XML, "TotalImpuestosRetenidos=")) ? Convert.ToDouble(getvalue(gInfo.XML, "TotalImpuestosRetenidos=")) : 0;
                    dr["Total"] = gInfo.Total;
                    dr["Moneda"] = gInfo.Moneda;
                    dr["TipoCambio"] = gInfo.TipoDeCambio;
                    // A blank SAT status falls back to the local flag: "CANCELADO" when Cancelado
                    // is true, otherwise "VIGENTE".
                    dr["EstatusSAT"] = string.IsNullOrWhiteSpace(gInfo.EstatusSAT) ? (gInfo.Cancelado ? "CANCELADO" : "VIGENTE") : gInfo.EstatusSAT;
                    dr["FechaIniSAT"] = gInfo.FechaIniSAT;
                    dr["FechaUltSAT"] = gInfo.FechaUltSAT;
                    // For CFDI version "3.3" the attributes are read as MetodoPago and FormaPago.
                    // Every other version string uses MetodoDePago and FormaDePago.
                    dr["MetodoDePago"] = gInfo.VersionCFDI == "3.3" ? getvalue(gInfo.XML, "MetodoPago=") : getvalue(gInfo.XML, "MetodoDePago=");

                    dr["FormaDePago"] = gInfo.VersionCFDI == "3.3" ? getvalue(gInfo.XML, "FormaPago=") : getvalue(gInfo.XML, "FormaDePago=");


                    dr["CondicionesDePago"] = getvalue(gInfo.XML, "CondicionesDePago=");
                    dr["VersionCFDI"] = gInfo.VersionCFDI;
                    dr["IsValid"] = gInfo.IsValid;
                    dr["Cancelado"] = gInfo.Cancelado;
                    // Builds a new receipt business object and makes one GetSindicalizado call per
                    // record.
                    dr["Sindicalizado"] = new CLS_ReciboSAT_BAL().GetSindicalizado(gInfo.ClaveNomina).ToString();

                }
                catch (Exception)
                {

                }
                dtImportGrid1.Rows.Add(dr);
            }

            if (loadTaxes)
            {
                if (!splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.ShowWaitForm();
                }
                splashScreenManager1.SetWaitFormDescription("Consultando impuestos..");
                DataTable dtTemp = new DataTable();
                DataTable taxes = new CLS_gMaestraBAL().GetTaxes(AnioSpinEdit.DateTime, MonthComboBoxEdit.DateTime);
                if (taxes != null && taxes.Rows.Count > 0)
                {
                    // ToTable with distinct set to true keeps one row per tax name in IMP, so each
                    // tax gets a single column.
                    DataTable dtt = taxes.DefaultView.ToTable(true, "IMP");
                    if (dtt != null)
                        dtTemp.Merge(dtt);
                    // Merge appends the fetched tax rows to those from earlier loads. The unbound
                    // handler's Select returns them in table order and uses the first match.
                    dtFacturasImpuestos.Merge(taxes);
                }
                if (dtTemp != null && dtTemp.Rows.Count > 0)
                {
                    foreach (DataRow dr in dtTemp.Rows)
                    {
                        string col = dr["IMP"].ToString();
                        int columnReplace = 0;
                        // Looks for an existing column whose FieldName equals the tax name, so a
                        // repeated search replaces that column instead of adding a second one. An
                        // AbsoluteIndex of 0 counts as not found.
                        foreach (GridColumn gc in ImportGrid1View.Columns.Reverse())
                        {
                            if (col == gc.FieldName)
                            {
                                columnReplace = gc.AbsoluteIndex;
                                break;
                            }
                        }
                        if (columnReplace != 0)
                        {
                            ImportGrid1View.Columns.RemoveAt(columnReplace);
                        }
                        GridColumn i1 = ImportGrid1View.Columns.AddField(col);
                        i1.Name = col;
                        i1.Caption = col;
                        i1.Visible = true;
                        i1.FieldName = col;
                        // The column is unbound decimal data, formatted as c2, and its footer sums
                        // the column. Its values come from
                        // ImportGrid1View_CustomUnboundColumnData.
                        i1.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                        i1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                        i1.DisplayFormat.FormatString = "c2";
                        i1.SummaryItem.FieldName = i1.FieldName;
                        i1.SummaryItem.DisplayFormat = "{0:C}";
                        i1.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;
                        // Removing the handler before adding it keeps exactly one subscription,
                        // although this runs once per tax column and once per load.
                        ImportGrid1View.CustomUnboundColumnData -= ImportGrid1View_CustomUnboundColumnData;
                        ImportGrid1View.CustomUnboundColumnData += ImportGrid1View_CustomUnboundColumnData;
                        columnasNuevas.Add(i1.FieldName);
                    }
                }                
                // The designer adds 39 columns, so this test is true once at least one tax column
                // has been added.
                if (ImportGrid1View.Columns.Count - 1 >= 39)
                {
                    var contadorIva = 0;
                    var contadorRetIva = 0;
                    var columnIndex = 0;
                    // Tax columns whose names contain "+IVA" or "+IEPS" are placed right after
                    // ImporteBase in the order they are met. For example, with ImporteBase at 14,
                    // the first gets 15 and the second 16. Names with "-IVA" or "-ISR" are counted
                    // separately from TotalImpuestosTrasladados. Once such a column is met,
                    // columnIndex stays at that base, so "+" columns later in the collection are
                    // placed relative to it.
                    columnIndex = ImportGrid1View.Columns["ImporteBase"].VisibleIndex;
                    foreach (GridColumn item in ImportGrid1View.Columns)
                    {
                        if (item.FieldName.Contains("+IVA") || item.FieldName.Contains("+IEPS"))
                        {
                            if (item.FieldName.Contains("+IVA"))
                            {
                                contadorIva = contadorIva + 1;
                                ImportGrid1View.Columns[item.FieldName].VisibleIndex = columnIndex + contadorIva;
                            }
                            if (item.FieldName.Contains("+IEPS"))
                            {
                                contadorIva = contadorIva + 1;
                                ImportGrid1View.Columns[item.FieldName].VisibleIndex = columnIndex + contadorIva;
                            }
                            
                        }
                        else if (item.FieldName.Contains("-IVA") || item.FieldName.Contains("-ISR"))
                        {
                            columnIndex = ImportGrid1View.Columns["TotalImpuestosTrasladados"].VisibleIndex;
                            if (item.FieldName.Contains("-IVA"))
                            {
                                contadorRetIva = contadorRetIva + 1;
                                ImportGrid1View.Columns[item.FieldName].VisibleIndex = columnIndex + contadorRetIva;
                            }
                            if (item.FieldName.Contains("-ISR"))
                            {
                                contadorRetIva = contadorRetIva + 1;
                                ImportGrid1View.Columns[item.FieldName].VisibleIndex = columnIndex + contadorRetIva;
                            }
                        }
                    }
                }
            }
            // An empty table binds null instead, so the grid shows no rows rather than an empty
            // schema.
            if (dtImportGrid1 != null && dtImportGrid1.Rows.Count > 0)
            {
                ImportGrid2Control1.DataSource = dtImportGrid1;
            }
            else
            {
                ImportGrid2Control1.DataSource = null;
            }
            if (splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.CloseWaitForm();
            }
        }

        /// <summary>
        /// Checks every record in the working list against the SAT, counts vigentes, cancelled and
        /// not-found results, and saves each new status with today's date through UpdateStatus. Any
        /// failure is rethrown as a new exception that carries only the original message, prefixed
        /// with the method name, so the caller must catch it.
        /// </summary>
        public void ValidatedInSAT()
        {
            CLS_gMaestraSAT_DAL gMaestraDAL = new CLS_gMaestraSAT_DAL();
            CLS_ComprobanteBAL consultarFacturaSATBAL = new CLS_ComprobanteBAL();
            int cAux = 0, cVig = 0, cNoEnc = 0;
            try
            {
                if(m_gMaestraList.Count == 0)
                {
                    MessageBox.Show("No se encontraron facturas para validar.");
                    return;
                }

                if (m_gMaestraList.Count > 0)
                {

                    for (int i = 0; i <= m_gMaestraList.Count - 1; i++)
                    {

                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }

                        splashScreenManager1.SetWaitFormDescription($"Validando: {(i + 1).ToString()} de {m_gMaestraList.Count.ToString()}");
                        Application.DoEvents();

                        // Starts from the stored status. Records already marked CANCELADO are not
                        // queried again and are counted as cancelled.
                        string strEstatus = m_gMaestraList[i].EstatusSAT; // inicializar con lo que viene en el sistema

                        
                        if(m_gMaestraList[i].EstatusSAT != "CANCELADO"){
                            strEstatus = consultarFacturaSATBAL.EstatusAnteSAT(m_gMaestraList[i].RFCEmisor, m_gMaestraList[i].RFCReceptor, Convert.ToDouble(m_gMaestraList[i].Total), m_gMaestraList[i].uuid);
                        }
                                               

                        // Any answer other than VIGENTE or CANCELADO, including null or empty, is
                        // counted as not found, yet it is still stored as the record's status.
                        if (strEstatus == "VIGENTE")
                        {
                            cVig = cVig + 1;
                        }
                        else if (strEstatus == "CANCELADO")
                        {
                            cAux = cAux + 1;
                        }
                        else
                        {
                            cNoEnc = cNoEnc + 1;
                        }

                        m_gMaestraList[i].EstatusSAT = strEstatus;
                        // The check date is stored as a short date string, which follows the
                        // current culture's format.
                        m_gMaestraList[i].FechaUltSAT = DateTime.Now.ToShortDateString();
                        gMaestraDAL.UpdateStatus(m_gMaestraList[i]);
                    }

                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    MessageBox.Show("El proceso de valicación ha finalizado, se encontraron: " + Environment.NewLine +
                         cVig + " comprobantes vigentes en SAT." + Environment.NewLine +
                         cAux + " comprobantes cancelados en SAT." + Environment.NewLine +
                         cNoEnc + " comprobantes NO encontrados en el SAT." + Environment.NewLine +
                         "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " + Environment.NewLine +
                         cAux  + " comprobantes cancelados en SAT." + Environment.NewLine +
                         cAux + " comprobantes cancelados en el Sistema." + Environment.NewLine,
                         "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                throw new System.Exception(string.Format("ValidatedInSAT: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the text between the first pair of double quotes after the first
        /// case-insensitive match of param. Null or blank XML, or no match, gives an empty string.
        /// For example, with xml containing MetodoPago="PUE" and param "MetodoPago=", pos points at
        /// M, start is 12 and e2 is 3, so the result is "PUE". The first match wins, even when it
        /// is the end of a longer attribute name. If no closing quote follows, e2 is -1 and
        /// Substring throws.
        /// </summary>
        public string getvalue(string xml, string param)
        {
            if (xml == null || xml.Trim() == "")
            {
                return "";
            }

            int pos = xml.ToUpper().IndexOf(param.ToUpper());

            if (pos <0)
            {
                return "";
            }

            string s1 = xml.Substring(pos);
            int start = s1.IndexOf("\"") + 1;
            int e2 = s1.Substring(start).IndexOf("\"");

            return xml.Substring(pos + start, e2);
        }


        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                CLS_gMaestraInfo _gInfo;

                try
                {
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();

                    // Requires exactly one checked row, and the select-all state is rejected.
                    // Otherwise the user is told to check a single row.
                    if ((TempGridCheckMarkSelection != null &&
                        TempGridCheckMarkSelection.SelectedCount == 1) && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        using (xANV100010 frm = new xANV100010())
                        {
                            // The entity and its XML are fetched fresh by the ID parsed from the
                            // row, so the viewer shows stored data, not the grid's copy.
                            _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["ID"]));
                            _gInfo.XML = m_gMaestraBAL.GetXML(_gInfo.ID);
                            if (string.IsNullOrEmpty(_gInfo.XML) ||
                                string.Compare(_gInfo.XML.Trim(), string.Empty, true) == 0)
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }

                            frm.gMaestraInfo = _gInfo;
                            frm.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                    }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }

        }

        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            try
            {
                ImportGrid2Control1.DataSource = null;


            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Supplies the value of each added tax column. It filters dtFacturasImpuestos by the row's
        /// ID, taken from ItemArray[1], which is "ID" in the table lsttogrid builds, and by the
        /// column's field name. The first match's IMPORTE becomes the cell value; with no match the
        /// value is left unset and the cell stays blank.
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, DevExpress.XtraGrid.Views.Base.CustomColumnDataEventArgs e)
        {
            if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
            {                
                if (((DataRowView)(e.Row)).Row.ItemArray != null && ((DataRowView)(e.Row)).Row.ItemArray.Length > 0)
                {
                    if (dtFacturasImpuestos != null && dtFacturasImpuestos.Rows.Count > 0)
                    {
                        System.Data.DataRow[] filas = dtFacturasImpuestos.Select(string.Format("ID={0} AND IMP='{1}'", ((DataRowView)(e.Row)).Row.ItemArray[1], e.Column.FieldName.Trim()));
                        if (filas.Length > 0)
                        {
                            var result = Convert.ToDouble(filas[0]["IMPORTE"].ToString());
                            e.Value = result;
                        }
                        
                    }
                        
                }
            }
        }

        /// <summary>
        /// Converts an amount to local currency and applies a sign based on origin and receipt
        /// type. Amounts already flagged SeConvirtioMXN come back unchanged.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {
            if (_gInfo.SeConvirtioMXN)
            {
                return _value;
            }
            else
            {
                // Exchange rates of 0, 1, 10, 100 or 1000, or a currency in MonedasList, are
                // treated as 1. The result is written back into _gInfo, so the caller's object
                // changes too.
                _gInfo.TipoDeCambio = ((_gInfo.TipoDeCambio == 0) ||
                                        (_gInfo.TipoDeCambio == 1) ||
                                        (_gInfo.TipoDeCambio == 10) ||
                                        (_gInfo.TipoDeCambio == 100) ||
                                        (_gInfo.TipoDeCambio == 1000) ||
                                        (_gInfo.Moneda != null && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper()))) ? 1 : _gInfo.TipoDeCambio;

                // Clientes with "ingreso" or Proveedores with "egreso" keep the sign. A nómina
                // "egreso" is flipped. Everything else comes out non-positive. For example, a
                // Proveedores ingreso of 100 at rate 20 gives -2000. The Clientes and Proveedores
                // tests compare type names case-sensitively; the nómina test ignores case.
                if ((string.Equals(_gInfo.Origen.Trim(), "Clientes".Trim()) &&
                    string.Equals(_gInfo.TipoComprobante, "ingreso")
                    ) ||
                    (
                    string.Equals(_gInfo.Origen.Trim(), "Proveedores".Trim()) &&
                    string.Equals(_gInfo.TipoComprobante, "egreso")))
                {
                    _value = _value * _gInfo.TipoDeCambio;
                }
                else if (
                    string.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim(), true) == 0 &&
                    string.Compare(_gInfo.TipoComprobante, "egreso", true) == 0)
                {
                    _value = _value * _gInfo.TipoDeCambio * -1;
                }
                else
                {
                    if (_value < 0)
                    {
                       _value = _value * _gInfo.TipoDeCambio;
                    }
                    else
                    {
                       _value = _value * _gInfo.TipoDeCambio * -1;
                    }
                }
            }

            return _value;
        }

        /// <summary>
        /// The first checked row's origin picks the report: the receipt report for nómina, the
        /// comprobante report otherwise. That report then runs for every checked row. The checked
        /// IDs are joined into one comma-separated parameter; for example, IDs 5, 9 and 12 give
        /// "5,9,12". Each row is re-fetched only to read its ID.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(0)).Row["ID"]));

                        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo _reportInfo;
                        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL _reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                        if (string.Equals(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim ()))
                        {
                             _reportInfo = _reportBAL.GetReport("GetRecibosSAT");
                        }
                        else
                        {
                             _reportInfo = _reportBAL.GetReport("GetComprobantesSAT");
                        }

                        if (_reportInfo == null)
                        {
                            throw new System.Exception("No se ha encontrado el reporte.");
                        }

                        System.Collections.ArrayList _values = new System.Collections.ArrayList();
                        string _ids = string.Empty;
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));
                            if (string.IsNullOrEmpty(_ids))
                            {
                                _ids = _gInfo.ID.ToString();
                            }
                            else
                            {
                                _ids = string.Format("{0},{1}", _ids, _gInfo.ID);
                            }
                        }
                        _values.Add(_ids);

                        CLS_Report _report = new CLS_Report();
                        _report.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString ;
                        _report.PerformReport(_reportInfo.Id, _values);
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes each checked record's XML to &lt;uuid&gt;.xml in a folder the user picks.
        /// Cancelling the dialog leaves SelectedPath empty, so nothing is written.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    string errores = "";
                    CLS_gMaestraSAT_BAL gMSB = new CLS_gMaestraSAT_BAL();

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
                        folderBrowserDialog.ShowDialog();
                        if (!string.IsNullOrEmpty(folderBrowserDialog.SelectedPath))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // A record that is not found is skipped without any message.
                                CLS_gMaestraInfo _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));

                                if (_gInfo != null)
                                {

                                    try
                                    {
                                        _gInfo.XML = m_gMaestraBAL.GetXML(_gInfo.ID);

                                        XmlDocument _doc = new XmlDocument();

                                        string xmlText = _gInfo.XML.Trim();
                                        // Whitespace between tags is collapsed. For example,
                                        // "<a>\n  <b/>" becomes "<a><b/>".
                                        xmlText = Regex.Replace(xmlText, @">\s+<", "><");

                                        StreamWriter _streamWriter = new StreamWriter(Path.Combine(folderBrowserDialog.SelectedPath, string.Format("{0}.xml", _gInfo.uuid)));
                                        _streamWriter.Write(xmlText);
                                        _streamWriter.Close();

                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", _gInfo.Serie, _gInfo.Folio), "", 0, "Descarga OK", _gInfo.Origen, "");

                                    }
                                    catch (System.Exception ex)
                                    {
                                        // errores is overwritten, so only the last failure is
                                        // reported, and the other files are still written. A
                                        // record whose XML is null fails on Trim and ends up here.
                                        errores = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", _gInfo.uuid, ex.Message);
                                    }

                                }

                            }

                            if (!string.IsNullOrEmpty(errores))
                            {
                                // Throwing here sends the error text to the outer catch, which
                                // shows it instead of the success message.
                                throw new Exception(errores);
                            }
                            else
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;
                CLS_gMaestraInfo _gInfo;
                try
                {
                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL _reportBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL();
                    CLS_Report _report = new CLS_Report();
                    LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo _reportInfo;

                    string errorsStr = "";
                   
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
                        folderBrowserDialog.ShowDialog();
                        if (!string.IsNullOrEmpty(folderBrowserDialog.SelectedPath))
                        {
                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", (i + 1), TempGridCheckMarkSelection.SelectedCount));
                                _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));

                                if (_gInfo != null)
                                {
                                    string dataFilterName = "";
                                    if (string.Equals(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                                    {
                                         _reportInfo = _reportBAL.GetReport("GetRecibosSAT");
                                        dataFilterName = "@gMaestraIds";                                        
                                    }
                                    else
                                    {
                                         _reportInfo = _reportBAL.GetReport("GetComprobantesSAT");
                                        dataFilterName = "@gMaestraIds";
                                    }
                                    
                                    // This check is outside the per-record try, so a missing
                                    // report ends the whole run through the outer catch, and no
                                    // later record is exported.
                                    if (_reportInfo == null)
                                    {
                                        throw new System.Exception("No se ha encontrado el reporte.");
                                    }

                                    try
                                    {

                                        Hashtable _hTable = new Hashtable();
                                        _hTable.Add(dataFilterName, _gInfo.ID.ToString());

                                        // The report definition files are resolved under an RPT
                                        // folder in the current directory, which is created here
                                        // if absent.
                                        if (!Directory.Exists(string.Format("{0}\\RPT\\", Environment.CurrentDirectory)))
                                        {
                                            Directory.CreateDirectory(string.Format("{0}\\RPT\\", Environment.CurrentDirectory));
                                        }

                                        ReportDocument cryRpt = CLS_Report.LoadRPT(_reportBAL.GetRPTFilePath(string.Format("{0}\\RPT\\", Environment.CurrentDirectory), _reportInfo.Id), _hTable, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                                        string fileName = string.Format("{0}{1}.pdf", _gInfo.Serie, _gInfo.Folio);

                                        CrystalDecisions.Shared.DiskFileDestinationOptions _disOpts = new CrystalDecisions.Shared.DiskFileDestinationOptions();
                                        _disOpts.DiskFileName = string.Format("{0}\\{1}", folderBrowserDialog.SelectedPath, fileName);

                                        cryRpt.ExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile;
                                        // The format is assigned twice. The later assignment wins,
                                        // so the file is written as PDF.
                                        cryRpt.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.WordForWindows;

                                        cryRpt.ExportOptions.ExportFormatOptions = new CrystalDecisions.Shared.PdfRtfWordFormatOptions();
                                        cryRpt.ExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat;
                                        
                                        cryRpt.ExportOptions.DestinationOptions = _disOpts;
                                        cryRpt.Export();
                                        _disOpts = null;
                                        cryRpt.Close();
                                        cryRpt.Dispose();

                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de PDF", string.Format("{0}-{1}.xml", _gInfo.Serie, _gInfo.Folio), "", 0, "Descarga OK", _gInfo.Origen, "");

                                    }
                                    catch(System.Exception ex)
                                    {
                                        // errorsStr is overwritten, so only the last export
                                        // failure is reported. The loop goes on with the next
                                        // record.
                                        errorsStr = string.Format("La factura con UUID [{0}] no pudo exportarse.\n {1}", _gInfo.uuid, ex.Message);
                                    }
                                   
                                }
                                
                            }

                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            if (!string.IsNullOrEmpty(errorsStr))
                            {
                                throw new Exception(errorsStr);  
                            }
                            else
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message +
                                    "\n" +
                                    ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;

                    // Closes the wait form here as well, so it does not stay open when the loop
                    // throws before reaching its own close.
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }

        }

        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The designer hides this button and the collapse button, so these handlers run only
            // if the items are made visible.
            ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Each click flips the auto-filter row on or off.
            ImportGrid1View.OptionsView.ShowAutoFilterRow = !ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
        }

        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Exports the grid control itself, so the output shows the grid's visible columns and
            // display settings.
            CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Opens DevExpress print preview for the current view.
            ImportGrid1View.ShowPrintPreview();
        }

        /// <summary>
        /// Loads the checked records and passes them to the grouping dialog, then reloads once it
        /// closes. reloadData re-runs Load, so afterwards the grid shows the current month, not the
        /// range that was searched.
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                // Inverting a flag that was just tested as true is the same as setting it to
                // false. finally sets it back to true.
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> list = new List<CLS_gMaestraInfo>();

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            list.Add(m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"])));
                        }

                        if (list.Count > 0)
                        {
                            using (xANC140010 frm = new xANC140010())
                            {
                                frm.gMaestraInfoList = list;
                                frm.ShowDialog();
                            }

                            reloadData();
                        }


                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// After a yes/no confirmation, passes the checked records, the current business object and
        /// the satellite type to the period dialog, then reloads. The same reset to the current
        /// month as with grouping applies.
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        if (MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> list = new List<CLS_gMaestraInfo>();

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                list.Add(m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"])));
                            }

                            if (list.Count > 0)
                            {

                                using (xANC150010 frm = new xANC150010())
                                {

                                    frm.gMaestraInfoList = list;
                                    frm.gMaestraBal = m_gMaestraBAL;
                                    frm.CurrentSatellite = xANC110012.SatelliteType.AuditaNET;
                                    frm.ShowDialog();
                                }

                                reloadData();
                            }

                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// The preview row shows the field set in the designer's PreviewFieldName, Informacion.
        /// Each click turns it on or off.
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview == true)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
                return;
            }

            ImportGrid1View.OptionsView.ShowPreview = true;
     
        }

        /// <summary>
        /// After confirmation, marks each checked record as cancelled and invalid with Informacion
        /// "Cancelado", saves it and logs it. The select-all state is refused.
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {

                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        CLS_gMaestraSAT_BAL gMaestraBAL = new CLS_gMaestraSAT_BAL();

                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            CLS_gMaestraInfo _gInfo;

                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));
                                if (_gInfo != null)
                                {
                                    _gInfo.IsValid = false;
                                    _gInfo.Cancelado = true;
                                    _gInfo.Informacion = "Cancelado";
                                    m_gMaestraBAL.Save(_gInfo);
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", _gInfo.Serie, _gInfo.Folio), "", 0, "Cancelada OK", _gInfo.Origen, "");
                                }
                            }

                            // The flag is set true only for the Search click, so Search's guard
                            // lets it run, then set false again. The finally block makes it true
                            // at the end.
                            bEnableEvents = true;
                            SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Flips cancelled visibility and the caption. When the editors still match the last
        /// searched range and the working list has rows, the list is rebuilt from m_gMaestraListAux
        /// and redrawn without reloading taxes. Otherwise a full Search runs. If every record was
        /// cancelled and hidden, the working list is empty, so this path ends in a Search.
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (m_IsCancelledVisible)
            {
                m_IsCancelledVisible = false;
                this.ShowCancelledbarButtonItem.Caption = "Mostrar canceladas";
            }
            else
            {
                m_IsCancelledVisible = true;
                this.ShowCancelledbarButtonItem.Caption = "Ocultar canceladas";
            }

            if (LastDateEnd.HasValue && LastDateInit.HasValue)
            {
                if (LastDateInit == AnioSpinEdit.DateTime &&
                    LastDateEnd == MonthComboBoxEdit.DateTime)
                {
                    if (m_gMaestraList != null && m_gMaestraList.Count > 0)
                    {
                        if (m_IsCancelledVisible)
                        {
                            //refresh data only
                            m_gMaestraList = new List<CLS_gMaestraInfo>(m_gMaestraListAux);
                        }
                        else
                        {
                            m_gMaestraList = m_gMaestraListAux.FindAll(x => !x.Cancelado);
                        }

                        lsttogrid(false);

                        return;
                    }
                }
            }

            // PerformClick reaches Search only while bEnableEvents is true; this handler doesn't
            // change the flag.
            SearchSimpleButton.PerformClick();
        }

        #endregion

        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Negative handles are group or filter rows with no data record, so only data rows are
            // coloured. Cancelled rows get a salmon to seashell gradient.
            if (e.RowHandle >= 0)
            {
                var Cancelado = Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"]));
                if (Cancelado)
                {
                    e.Appearance.BackColor = System.Drawing.Color.Salmon;
                    e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
                }
            }
        }
        private void RibbonControl_Click(object sender, System.EventArgs e)
        {

        }

        /// <summary>
        /// Validates only the checked rows against the SAT. It prefers the in-memory record from
        /// GetMaestraInfo so the grid list changes in place, and falls back to the database.
        /// Records already CANCELADO skip the query. Each status is saved, the working and
        /// unfiltered lists are synced, and the grid is rebuilt without reloading taxes. It does
        /// not check bEnableEvents.
        /// </summary>
        private void btnValidarSat_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            CLS_gMaestraSAT_DAL gMaestraDAL = new CLS_gMaestraSAT_DAL();
            CLS_ComprobanteBAL consultarFacturaSATBAL = new CLS_ComprobanteBAL();
            int cAux = 0, cVig = 0, cNoEnc = 0;

            try
            {
                if(TempGridCheckMarkSelection.SelectedCount == 0)
                {
                    MessageBox.Show("No se ha seleccionado ninguna Factura para Validar.");
                    return;
                }

                if (TempGridCheckMarkSelection.SelectedCount > 0)
                {

                    for (int i = 0; i <= TempGridCheckMarkSelection.SelectedCount - 1; i++)
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }

                        splashScreenManager1.SetWaitFormDescription($"Validando: {(i + 1).ToString()} de {TempGridCheckMarkSelection.SelectedCount.ToString()}");
                        Application.DoEvents();

                        CLS_gMaestraInfo _gInfo = GetMaestraInfo(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));
                        if (_gInfo == null)
                        {
                            _gInfo = m_gMaestraBAL.GetEntityObjects(Convert.ToInt32(((DataRowView)TempGridCheckMarkSelection.GetSelectedRow(i)).Row["ID"]));
                        }

                        string strEstatus = _gInfo.EstatusSAT; // inicializar con lo que viene en el sistema
                        if(_gInfo.EstatusSAT != "CANCELADO"){
                            strEstatus = consultarFacturaSATBAL.EstatusAnteSAT(_gInfo.RFCEmisor, _gInfo.RFCReceptor, Convert.ToDouble(_gInfo.Total), _gInfo.uuid);
                        }

                        if (strEstatus == "VIGENTE")
                        {
                            cVig = cVig + 1;
                        }
                        else if (strEstatus == "CANCELADO")
                        {
                            cAux = cAux + 1;
                        }
                        else
                        {
                            cNoEnc = cNoEnc + 1;
                        }

                        _gInfo.EstatusSAT = strEstatus;
                        _gInfo.FechaUltSAT = DateTime.Now.ToShortDateString();
                        gMaestraDAL.UpdateStatus(_gInfo);

                        UpdateGMaestraList(_gInfo);
                    }

                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    MessageBox.Show("El proceso de valicación ha finalizado, se encontraron: " + Environment.NewLine +
                         cVig + " comprobantes vigentes en SAT." + Environment.NewLine +
                         cAux + " comprobantes cancelados en SAT." + Environment.NewLine +
                         cNoEnc + " comprobantes NO encontrados en el SAT." + Environment.NewLine +
                         "Los comprobantes han sido actualizados en base a la información del SAT, de la siguiente manera: " + Environment.NewLine +
                         cAux + " comprobantes cancelados en SAT." + Environment.NewLine +
                         cAux + " comprobantes cancelados en el Sistema." + Environment.NewLine,
                         "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    // The checks are cleared before the rebuild, so the next action starts with no
                    // rows selected.
                    TempGridCheckMarkSelection.ClearSelection();
                    lsttogrid(false);
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// Copies the new SAT status and check date into the working-list entry with the same ID,
        /// and into m_gMaestraListAux, so the cancelled toggle shows the validated values. Only the
        /// first ID match is changed. Both lists are built from the same objects in the flows shown
        /// here, so the Aux entry is normally the object just updated.
        /// </summary>
        public void UpdateGMaestraList(CLS_gMaestraInfo gMaestraInfo)
        {
            for (int i = 0; i < m_gMaestraList.Count; i++)
            {
                if (m_gMaestraList[i].ID == gMaestraInfo.ID)
                {
                    m_gMaestraList[i].EstatusSAT = gMaestraInfo.EstatusSAT;
                    m_gMaestraList[i].FechaUltSAT = gMaestraInfo.FechaUltSAT;
                    CLS_gMaestraInfo auxInfo = m_gMaestraListAux != null ? m_gMaestraListAux.Find(x => x != null && x.ID == gMaestraInfo.ID) : null;
                    if (auxInfo != null)
                    {
                        auxInfo.EstatusSAT = gMaestraInfo.EstatusSAT;
                        auxInfo.FechaUltSAT = gMaestraInfo.FechaUltSAT;
                    }
                    break;
                }
            }
        }

        /// <summary>
        /// Linear search by ID through the working list. It returns the live object, so changes to
        /// it show up in the next lsttogrid. It returns null when the ID isn't in the list.
        /// </summary>
        public CLS_gMaestraInfo GetMaestraInfo(int id)
        {
            foreach (var item in m_gMaestraList)
            {
                if (item.ID == id)
                {
                    return item;
                }
            }

            return null;
        }
    }
}
