using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.IO;
using System.Xml;
using System.Diagnostics;
using System.Xml.Serialization;
using System.Xml.XPath;
using System.Drawing;
using System.Windows;
using System.Windows.Forms;
using System.Collections;
using System.Text.RegularExpressions;
using System.Linq;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Menu;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.Classes;
using CrystalDecisions.CrystalReports.Engine;
using CrystalDecisions.Shared;
using DevExpress.XtraTreeList.Columns;
using System.Globalization;

using AuditaNET;

namespace AuditaNET.Forms
{
    public class xANC110010 : eBookGeneralRibbonForm
    {

        #region variables globales

        private List<CLS_gMaestraInfo> m_gMaestraList;    
        private CLS_gMaestraSAT_BAL m_gMaestraBAL;
        private GridCheckMarksSelection TempGridCheckMarkSelection;        

        public int SesionId { get; set; }

        public bool m_IsCancelledVisible { get; set; }

        public bool ExisteConexion;
        public bool BaseVacia;

        private DataTable dtImpuestos = new DataTable();
        private DataTable dtFacturasImpuestos = new DataTable();
        private List<string> columnasNuevas = new List<string>();
        #endregion

        #region Constructores
        public xANC110010()
        {
            InitializeComponent();
        }
        #endregion

        #region Métodos Públicos
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }
        private void reloadData()
        {
            bEnableEvents = true;
            // Guardar los selección del Mes y el Año
            string _Mes = MonthComboBoxEdit.SelectedItem.ToString();
            int _Year = Convert.ToInt32(AnioSpinEdit.EditValue);
            // Ejecutar la Carga Inicial del Form.
            xANC110010_Load(this, new System.EventArgs());
            // Cargar en los combo el Mes y Año despues de la carga Inicial del Form
            AnioSpinEdit.EditValue = _Year;
            MonthComboBoxEdit.SelectedItem = _Mes;
            // Ejecutar la consulta de los datos.
            this.SearchSimpleButton.PerformClick();
            // Habilitar el cambio de Eventos.
            bEnableEvents = false;
        }
        private string OutputNameFormat = string.Empty;

        public string OrigenSeleccionado = "Clientes".Trim();
        private void verifyGridLayout(string origen, string tipoComprobante)
        {
            string root = Environment.CurrentDirectory;            
            string pathFileRecibo = Path.Combine(root, "Recibo1.xml");
            string pathFileFactura = Path.Combine(root, "Factura1.xml");
            string pathFileReciboEgreso = Path.Combine(root, "Recibo11.xml");
            string pathFileFacturaEgreso = Path.Combine(root, "Factura11.xml");
            string pathFileReciboIngreso = Path.Combine(root, "Recibo11.xml");
            string pathFileFacturaIngreso = Path.Combine(root, "Factura11.xml");
            XmlDocument xmlDoc = new XmlDocument();

            if (string.Equals(origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim()))
            {
                TrabajadoresZalbenobarButtonItem.Enabled = true;
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(pathFileRecibo))
                    {
                        xmlDoc.LoadXml(AuditaNET.Properties.Resources.Recibo);                        
                        xmlDoc.Save(pathFileRecibo);
                    }
                }
                else
                {
                    if (!File.Exists(pathFileRecibo))
                    {
                        xmlDoc.LoadXml(AuditaNET.Properties.Resources.Recibo);
                        xmlDoc.Save(pathFileRecibo);
                    }
                }
                ImportGrid1View.RestoreLayoutFromXml(pathFileRecibo);
            }
            else
            {
                TrabajadoresZalbenobarButtonItem.Enabled = false;
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(pathFileFacturaEgreso))
                    {
                        xmlDoc.LoadXml(AuditaNET.Properties.Resources.FacturaEgreso); 
                        xmlDoc.Save(pathFileFacturaEgreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathFileFacturaEgreso);

                }
                else
                {
                    if (!File.Exists(pathFileFacturaIngreso))
                    {
                        xmlDoc.LoadXml(AuditaNET.Properties.Resources.FacturaIngreso); 
                        xmlDoc.Save(pathFileFacturaIngreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathFileFacturaIngreso);
                }
            }
        }

        private void verifyGridLayout(string origen)
        {
            CLS_xtraGridControl xtraGridLayout = new CLS_xtraGridControl();
            if (string.Equals(origen, BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim()))
            {
                OrigenSeleccionado = BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim();
                xtraGridLayout.RestoreDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value), ImportGrid1View);
            }
            else if (string.Equals(origen, BO_LibraryGuardata.gEnumOrigenes.Clientes.Value.Trim()))
            {
                OrigenSeleccionado = BO_LibraryGuardata.gEnumOrigenes.Clientes.Value.Trim();
                xtraGridLayout.RestoreDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Clientes.Value), ImportGrid1View);
                RFCEmisorGridColumn.Visible = false;
                RazonSocialEmisorGridColumn.Visible = false;
                RFCReceptorGridColumn.Visible = true;
                RazonSocialReceptorGridColumn.Visible = true;
            }
            else if (string.Equals(origen, BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value.Trim()))
            {
                OrigenSeleccionado = BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value.Trim();
                xtraGridLayout.RestoreDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value), ImportGrid1View);
                RFCEmisorGridColumn.Visible = true;
                RazonSocialEmisorGridColumn.Visible = true;
                RFCReceptorGridColumn.Visible = false;
                RazonSocialReceptorGridColumn.Visible = false;
            }

            ImportGrid1View.BestFitColumns();
        }

        private void LoadUserPermissions()
        {
            try
            {
                OrigenlabelControl.Text = string.Empty;
                CLS_PermissionBAL oPermissionBAL = new CLS_PermissionBAL();
                CLS_PERMISOS _Permisos = oPermissionBAL.GetUserPermissionsOverAuditaNet();
                if (_Permisos != null)
                {
                    if (_Permisos[0])
                    {
                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'" + BO_LibraryGuardata.gEnumOrigenes.Clientes.Value + "'" : "'" + BO_LibraryGuardata.gEnumOrigenes.Clientes.Value + "'";
                    }
                    if (_Permisos[1])
                    {
                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'" + BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value + "'" : "'" + BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value + "'";
                    }
                    if (_Permisos[2])
                    {
                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'" + BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value + "'" : "'" + BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value + "'";
                    }
                }
            }
            catch (Exception ex)
            {

                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        private string GetNameLayout(string Origen)
        {
            string layoutConfigView = string.Empty;
            return string.Format("{0}{1}{2}", this.Name, GLOBAL.gUsuario.Iniciales, Origen.Replace(" ", ""));

        }

        private string GetPathFileLayout(string Origen)
        {
            string layoutConfigView = string.Empty;
            return string.Format(@"{0}{1}v{2}{3}{4}.xml", Environment.CurrentDirectory,"\\Temp\\", this.Name, GLOBAL.gUsuario.Iniciales, Origen.Replace(" ", ""));

        }

        #endregion

        #region Eventos
        private void ImportGrid1View_CustomColumnDisplayText(object sender, CustomColumnDisplayTextEventArgs e)
        {
            System.Globalization.NumberFormatInfo localeInfo =  (NumberFormatInfo)System.Globalization.CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            localeInfo.CurrencyNegativePattern = 14; 
            string _Valor = string.Format(localeInfo, "{0:c2}", e.Value);
            if (e.Column.FieldName == "Total" || e.Column.FieldName == "Subtotal" || e.Column.FieldName == "Iva")
            {
                e.DisplayText = _Valor;
            }
        }

        private void xANC110010_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        private void xANC110010_Load(object sender, System.EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    
                    ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    SetProgramMessage("Cargando información");
                    this.TempGridCheckMarkSelection = new GridCheckMarksSelection(this.ImportGrid1View);

                    FormNameBarStaticItem.Caption = Name;
                    // Cargar los Meses, dias y el Año de acuerdo a la fecha actual.
                    loadActualDate();
                    //cargar los permisos

                    LoadUserPermissions();
                    try
                    {
                        CLS_xtraGridControl xtraGridLayout = new CLS_xtraGridControl();
                        if (!File.Exists(String.Format(@"{0}", GetPathFileLayout(BO_LibraryGuardata.gEnumOrigenes.Clientes.Value))))
                        {
                            xtraGridLayout.SaveDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Clientes.Value), ImportGrid1View);
                        }
                        if (!File.Exists(String.Format(@"{0}", GetPathFileLayout(BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value))))
                        {
                            xtraGridLayout.SaveDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value), ImportGrid1View);
                        }
                        if (!File.Exists(String.Format(@"{0}", GetPathFileLayout(BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value))))
                        {
                            MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(AuditaNET.Properties.Resources.Recibo));
                            stream.Seek(0, SeekOrigin.Begin);

                            ImportGrid1View.RestoreLayoutFromStream(stream);
                            xtraGridLayout.SaveDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value), ImportGrid1View);
                        }
                        xtraGridLayout.RestoreDevexpressLayout(GetNameLayout(BO_LibraryGuardata.gEnumOrigenes.Clientes.Value), ImportGrid1View);
                        ImportGrid1View.BestFitColumns();
                    }
                    catch{}

                    CLS_GeneralConfig_Info Info = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                    OutputNameFormat = Info.FormatOutputName;
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        private void xANC110010_Activated(object sender, System.EventArgs e)
        {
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

        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    if (!splashScreenManager1.IsSplashFormVisible) 
                    { 
                        splashScreenManager1.ShowWaitForm();
                    }
                    Application.DoEvents();
                    //validar los campos del mes y el año
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                    {
                        throw new Exception("Debe establecer un año superior al 2010");
                    }
                    else if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                    {
                        throw new Exception("Debe establecer un mes");
                    }

                    
                    ImportGrid2Control1.DataSource = null;
                    ImportGrid2Control1.RefreshDataSource();

                    splashScreenManager1.SetWaitFormDescription("Obtener información del mes y año seleccionados...");
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    m_gMaestraList = m_gMaestraBAL.GetEntityObjectsbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), false, new CLS_gMaestraSATFieldNames(),OrigenlabelControl.Text);
                    CLS_GeneralConfig_BAL oGeneralConfigBAL = new CLS_GeneralConfig_BAL();
                    CLS_GeneralConfig_Info GeneralInfo = oGeneralConfigBAL.GetGeneralConfigInfo();

                    if (GeneralInfo != null && GeneralInfo.ImportarZalbeno)
                    {
                        TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                    }
                    else
                    {
                        ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                        TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;

                        
                    }

                    
                    if (GeneralInfo != null )
                    {
                        if (GeneralInfo.MostrarImpuestos)
                        {
                            if (GeneralInfo.MostrarImpuestosSum)
                            {
                                dtImpuestos = m_gMaestraBAL.GetImpuestosbyMesAñoSum(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), OrigenlabelControl.Text);
                                dtFacturasImpuestos = m_gMaestraBAL.GetFacturasAndImpuestosbyMesAñoSum(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), OrigenlabelControl.Text);

                            } else
                            {
                                dtImpuestos = m_gMaestraBAL.GetImpuestosbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), OrigenlabelControl.Text);
                                dtFacturasImpuestos = m_gMaestraBAL.GetFacturasAndImpuestosbyMesAño(MonthComboBoxEdit.SelectedItem.ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), OrigenlabelControl.Text);
                            }

                           
                            

                            ImportGrid1View.Columns["ISHPorcentaje"].Visible = true;
                            ImportGrid1View.Columns["ISHImporte"].Visible = true;
                        } else
                        {
                            ImportGrid1View.Columns["ISHPorcentaje"].Visible = false;
                            ImportGrid1View.Columns["ISHImporte"].Visible = false;
                        }
                    }


                    if (m_gMaestraList != null && m_gMaestraList.Count > 0)
                    {
                        if (!ctrL_GeneralAgrupacion1.EstatusList.Contains("Cancelado"))
                        {                            
                            this.m_gMaestraList = m_gMaestraList.FindAll(delegate(CLS_gMaestraInfo x) { return (x.Cancelado == false); });
                        }
                    }

                    splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");
                    //cargar la tabla dinamica con los datos del año y mes                    
                    ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();                    
                    ctrL_GeneralAgrupacion1.LoadPivotGridData(m_gMaestraBAL.GetResumenMensual(Convert.ToInt32(AnioSpinEdit.EditValue), MonthComboBoxEdit.SelectedIndex + 1, false, OrigenlabelControl.Text));

                    ctrL_GeneralAgrupacion1.FocusedCellChanged();
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    if (splashScreenManager1.IsSplashFormVisible) { splashScreenManager1.CloseWaitForm(); }
                    bEnableEvents = true;
                    SetProgramMessage("");
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void VerXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    // Inicializar la clase de negocio
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount == 1 && !this.TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        using (xANV100010 xANV100010_Form = new xANV100010())
                        {
                            CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            // Obtener el XML
                            gMaestraInfo.XML = m_gMaestraBAL.GetXML(gMaestraInfo.ID);
                            // Verificar que el XML exista.
                            if (string.IsNullOrEmpty(gMaestraInfo.XML) || string.Compare(gMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                            {
                                throw new Exception(@"El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }                            
                            xANV100010_Form.gMaestraInfo = gMaestraInfo;
                            xANV100010_Form.ShowDialog();
                        }
                    }
                    else
                    {
                        throw new Exception(@"Solo debe seleccionar un xml para poder visualizarlo.");
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }

        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            try
            {
                ImportGrid2Control1.DataSource = null;
                if (this.ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                {
                    TrabajadoresZalbenobarButtonItem.Enabled = false;
                }
                if (this.m_gMaestraList != null && this.m_gMaestraList.Count > 0 && this.ctrL_GeneralAgrupacion1.AgrupacionIdList != null && this.ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    this.TempGridCheckMarkSelection.ClearSelection();

                    
                    List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                    string Origen = string.Empty;
                    string tipocomprobante = string.Empty;
                    TrabajadoresZalbenobarButtonItem.Enabled = false;
                    foreach (int Agrupacion in this.ctrL_GeneralAgrupacion1.AgrupacionIdList)
                    {
                        var tempMaestraInfoList = m_gMaestraList.FindAll(delegate(CLS_gMaestraInfo x) { return (x.AgrupacionId == Agrupacion); });
                        if (tempMaestraInfoList != null && tempMaestraInfoList.Count > 0)
                        {
                            foreach (CLS_gMaestraInfo info in tempMaestraInfoList)
                            {
                                if (info.Origen.Trim() == BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value && string.Equals(info.TipoComprobante,"egreso"))
                                {
                                    TrabajadoresZalbenobarButtonItem.Enabled = true;
                                }

                                string[] monedaspesos = { "MXN", "PESOS" };

                                info.TipoDeCambio = (info.TipoDeCambio == 0.0 
                                    || info.TipoDeCambio == 1.0
                                    || info.TipoDeCambio == 10.0
                                    || info.TipoDeCambio == 100.0
                                    || info.TipoDeCambio == 1000.0
                                    || (info.Moneda != null && monedaspesos.Contains(info.Moneda.Trim().ToUpper()))
                                    ) ? 1.0 : info.TipoDeCambio;


                                if ((string.Equals(info.Origen.Trim(),BO_LibraryGuardata.gEnumOrigenes.Clientes.Value.Trim()) &&
                                        string.Equals(info.TipoComprobante, "ingreso")) 
                                    || (string.Equals(info.Origen.Trim(),BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value.Trim()) &&
                                        string.Equals(info.TipoComprobante, "egreso")))
                                {
                                    if (!info.SeConvirtioMXN)
                                    {
                                        info.Total *= info.TipoDeCambio;
                                        info.Subtotal *= info.TipoDeCambio;
                                        info.Iva *= info.TipoDeCambio;
                                    }
                                } else if (string.Compare(info.Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim(), true) == 0
                                        && string.Compare(info.TipoComprobante, "egreso", true) == 0)                                    
                                {
                                    if (!info.SeConvirtioMXN)
                                    {
                                        info.Total *= info.TipoDeCambio * -1;
                                        info.Subtotal *= info.TipoDeCambio * -1;
                                        info.Iva *= info.TipoDeCambio * -1;
                                    }
                                } else
                                {
                                    if (!info.SeConvirtioMXN)
                                    {
                                        info.Total = info.Total < 0 ? info.Total * info.TipoDeCambio : info.Total * info.TipoDeCambio * -1;
                                        info.Subtotal = info.Subtotal < 0 ? info.Subtotal * info.TipoDeCambio : info.Subtotal * info.TipoDeCambio * -1;
                                        info.Iva = info.Iva < 0 ? info.Iva * info.TipoDeCambio : info.Iva * info.TipoDeCambio * -1;
                                    } else
                                    {
                                        info.Total = info.Total < 0 ? info.Total : info.Total * -1;
                                        info.Subtotal = info.Subtotal < 0 ? info.Subtotal : info.Subtotal * -1;
                                        info.Iva = info.Iva < 0 ? info.Iva : info.Iva * -1;
                                    }
                                }
                                
                                info.SeConvirtioMXN = true;
                                gMaestraInfoList.Add(info);
                                Origen = info.Origen;
                                tipocomprobante = info.TipoComprobante.Trim().ToUpper();
                            }
                        }

                    }
                    if (!string.IsNullOrEmpty(Origen))
                    {
                        verifyGridLayout(Origen);
                        if (tipocomprobante == "PAGO")
                        {
                            DescuentoGridColumn.Visible = false;
                            TotalGridColumn.Visible = false;
                            MonedaGridColumn.Visible = false;
                            VersionGridColumn.Visible = false;
                            FormaDePagoGridColumn.Visible = false;
                            MetodoDePagoGridColumn.Visible = false;
                            FechaPagoGridColumn.Visible = true;
                            MontoPagoGridColumn.Visible = true;
                        }
                        else
                        {
                            DescuentoGridColumn.Visible = true;
                            TotalGridColumn.Visible = true;
                            MonedaGridColumn.Visible = true;
                            VersionGridColumn.Visible = true;
                            FormaDePagoGridColumn.Visible = true;
                            if (!string.Equals(Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim()))
                            {
                                FechaPagoGridColumn.Visible = false;
                            }
                            MontoPagoGridColumn.Visible = false;
                            MetodoDePagoGridColumn.Visible = true;
                        }
                    }
                    
                    ImportGrid2Control1.DataSource = gMaestraInfoList;
                    ImportGrid1View.ExpandAllGroups();
                    SetProgramMessage(" Cargando Impuestos...");
                    foreach (DataColumn dc in dtImpuestos.Columns)
                    {
                        int totalcolumnas = ImportGrid1View.Columns.Count;
                        int ConteoRepeticiones = 0;
                        foreach (GridColumn gc in ImportGrid1View.Columns)
                        {
                            if (dc.ColumnName != gc.FieldName)
                            {
                                ConteoRepeticiones = ConteoRepeticiones + 1;
                            }
                            
                        }

                        if (ConteoRepeticiones == totalcolumnas)
                        {
                            GridColumn newColumn = ImportGrid1View.Columns.AddField(dc.ColumnName);
                            newColumn.Name = dc.ColumnName;
                            newColumn.Caption = dc.ColumnName;
                            newColumn.Visible = true;
                            newColumn.FieldName = dc.ColumnName;
                            newColumn.UnboundType = DevExpress.Data.UnboundColumnType.Decimal;
                            //new column properties
                            newColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
                            newColumn.DisplayFormat.FormatString = "c2";

                            //new column summary
                            newColumn.SummaryItem.FieldName = newColumn.FieldName;
                            newColumn.SummaryItem.DisplayFormat = "{0:C}";
                            newColumn.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Sum;

                            //adding handlers
                            ImportGrid1View.CustomUnboundColumnData -= new CustomColumnDataEventHandler(ImportGrid1View_CustomUnboundColumnData);
                            ImportGrid1View.CustomUnboundColumnData += new CustomColumnDataEventHandler(ImportGrid1View_CustomUnboundColumnData);
                            this.columnasNuevas.Add(newColumn.FieldName);

                            
                            
                        }
                    }

                    ImportGrid2Control1.RefreshDataSource();
                    SetProgramMessage("");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
            }
            finally
            {
                this.Cursor = System.Windows.Forms.Cursors.Default;
            }
        }

        private void ImportGrid1View_CustomUnboundColumnData(object sender, CustomColumnDataEventArgs e) {
            if(this.columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData){
                CLS_gMaestraInfo data = (CLS_gMaestraInfo)e.Row;
                if (data != null)
                {
                    DataRow[] foundRows;

                    foundRows = dtFacturasImpuestos.Select("ID= " + data.ID.ToString() + " AND IMP='" + e.Column.FieldName.Trim().Replace("'", "''") + "'");

                    if (foundRows.Count() > 0)
                    {
                        double valor = Convert.ToDouble(foundRows[0]["IMPORTE"].ToString());


                        string[] monedaspesos = { "MXN", "PESOS" };

                        data.TipoDeCambio = (data.TipoDeCambio == 0d
                                    || data.TipoDeCambio == 1d
                                    || data.TipoDeCambio == 10d
                                    || data.TipoDeCambio == 100d
                                    || data.TipoDeCambio == 1000d
                                    || (data.Moneda != null && monedaspesos.Contains(data.Moneda.Trim().ToUpper()))
                                    ) ? 1.0 : data.TipoDeCambio;


                        if ((string.Equals(data.Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Clientes.Value.Trim()) &&
                                        string.Equals(data.TipoComprobante, "ingreso"))
                                    || (string.Equals(data.Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Proveedores.Value.Trim()) &&
                                        string.Equals(data.TipoComprobante, "egreso")))
                        {
                            valor *= data.TipoDeCambio;
                            
                        }
                        else if ( string.Compare(data.Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim(), true) == 0
                                        && string.Compare(data.TipoComprobante, "egreso", true) == 0)                            
                        {
                            valor = valor * data.TipoDeCambio * -1;                            
                        }
                        else
                        {                            
                            valor = valor < 0 ? valor * data.TipoDeCambio : valor * data.TipoDeCambio * -1;                            
                            
                        }

                        e.Value = valor;
                    }
                }
            }

        }

        private void VerPrintFormatBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                        // inicializar la clase d reporte
                        CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
                        CLS_ReportInfo gReportInfo;
                        //verificar si es recibo de nomina o comprobantes
                        if(string.Equals(gMaestraInfo.Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim()))
                        {
                            gReportInfo = oReportBAL.GetReport("GetRecibosSAT");
                        }
                        else
                        {
                            gReportInfo = oReportBAL.GetReport("GetComprobantesSAT");
                        }
                        
                        if (gReportInfo == null)
                        {
                            throw new Exception("No se ha encontrado el reporte.");
                        }
                        
                        // Inicializar las Hashable del QRcode
                        ArrayList arlWhere = new ArrayList();
                        string tempIds = string.Empty;
                        CLS_QRCodeBAL qrBAL = new CLS_QRCodeBAL();
                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                            // Almacenar las id para desplegar el reporte
                            if (string.IsNullOrEmpty(tempIds))
                            {
                                tempIds = gMaestraInfo.ID.ToString();
                            }
                            else
                            {
                                tempIds = string.Format("{0},{1}", tempIds, gMaestraInfo.ID);
                            }
                            // Obtener el objeto del gComprobante del banco de datos.
                            CLS_gComprobanteInfo gComprobanteInfo = new CLS_gComprobanteInfo();
                            gComprobanteInfo = new CLS_gComproanteSAT_BAL().GetEntityObject(gMaestraInfo.ID);
                            // Verificar si existe el objeto
                            if (gComprobanteInfo != null)
                            {
                                qrBAL.BuildAndInsertQRCode(99, gMaestraInfo.ID, gMaestraInfo.Total, gMaestraInfo.TipoDeCambio, gMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, gMaestraInfo.RFCEmisor, gMaestraInfo.RFCReceptor, gMaestraInfo.uuid, (int)CLS_QRCodeBAL.QRCodeModesEnum.AUDITANETSAT);
                            }
                        }
                        // agregar los Id a la propiedad del los parámetros
                        arlWhere.Add(tempIds);
                        //mostrar el reporte
                        CLS_Report oReport = new CLS_Report();
                        oReport.connectionString = GLOBAL.CONFIG.SystemConnectionString;
                        oReport.PerformReport(gReportInfo.Id, arlWhere);
                        //eliminar Codigo QR
                        qrBAL.DeleteQRCode(99, tempIds);
                        //limpiar la seleccion
                        this.TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void DownloadXMLbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    String falloXML = "";
                    CLS_gMaestraSAT_BAL oComprobanteBAL = new CLS_gMaestraSAT_BAL();
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        String path = "";
                        SaveFileDialog Description = new SaveFileDialog();
                        Description.FileName = "Save Here";
                        
                        if (Description.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                        {
                            path = Path.GetDirectoryName(Description.FileName);
                        }
                        if (!string.IsNullOrEmpty(path))
                        {                            
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo oMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                
                                if (oMaestraInfo != null)
                                {
                                    try
                                    {
                                        oMaestraInfo.XML = m_gMaestraBAL.GetXML(oMaestraInfo.ID);
                                        XmlDocument _docxmlDoc = new XmlDocument();
                                        String strXML = oMaestraInfo.XML.Trim();
                                        strXML = Regex.Replace(strXML, @">\s+<", "><");

                                        StreamWriter outputFile = new StreamWriter(Path.Combine(path, string.Format("{0}.xml", m_gMaestraBAL.GetMaestraOutputFileName(oMaestraInfo, this.OutputNameFormat))));
                                        outputFile.Write(strXML);
                                        outputFile.Close();
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", oMaestraInfo.Serie, oMaestraInfo.Folio), "", 0, "Descarga OK", oMaestraInfo.Origen, "");
                                    }
                                    catch (System.Exception exXml)
                                    {
                                        falloXML += String.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", oMaestraInfo.uuid, exXml.Message) + Environment.NewLine;


                                    }
                                    
                                }
                            }
                            if (!String.IsNullOrEmpty(falloXML))
                                throw new Exception(falloXML);
                            else
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void DownLoadPDFbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    String falloPDF = "";
                    

                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {


                        String path = "";
                        FolderBrowserDialog Carpeta = new FolderBrowserDialog();
                        Carpeta.RootFolder = Environment.SpecialFolder.UserProfile;
                        Carpeta.ShowDialog();
                        path = Carpeta.SelectedPath;
                        if (!string.IsNullOrEmpty(path))
                        {

                            if (!splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }


                            ReportDocument cryRpt = new ReportDocument();
                            CLS_gMaestraSAT_BAL oComprobanteBAL = new CLS_gMaestraSAT_BAL();
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", i + 1, this.TempGridCheckMarkSelection.SelectedCount));
                                CLS_gMaestraInfo oMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;


                                CLS_QRCodeBAL qrBAL = new CLS_QRCodeBAL();
                                CLS_gComprobanteInfo gComprobanteInfo = new CLS_gComprobanteInfo();
                                gComprobanteInfo = new CLS_gComproanteSAT_BAL().GetEntityObject(oMaestraInfo.ID);
                                // Verificar si existe el objeto
                                if (gComprobanteInfo != null)
                                {
                                    qrBAL.BuildAndInsertQRCode(99, oMaestraInfo.ID, oMaestraInfo.Total, oMaestraInfo.TipoDeCambio, oMaestraInfo.VersionCFDI, gComprobanteInfo.SelloCFD, oMaestraInfo.RFCEmisor, oMaestraInfo.RFCReceptor, oMaestraInfo.uuid, (int)CLS_QRCodeBAL.QRCodeModesEnum.AUDITANETSAT);
                                }

                                String sPath = String.Format("{0}.PDF", ((CLS_gMaestraSAT_BAL)m_gMaestraBAL).GetMaestraOutputFileName(oMaestraInfo, this.OutputNameFormat));

                                String strPath = System.IO.Path.Combine(path, sPath);
                                CLS_ReportInfo gReportInfo;
                                CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
                                gReportInfo = string.Compare(oMaestraInfo.Origen.Trim(), BO_LibraryGuardata.gEnumOrigenes.Recibos_de_Nómina.Value.Trim()) == 0 ? oReportBAL.GetReport("GetRecibosSAT") : oReportBAL.GetReport("GetComprobantesSAT");

                                if (gReportInfo == null)
                                {
                                    throw new Exception("No se encuentra el reporte");
                                }

                                //mostrar el reporte
                                String gDirectory = oReportBAL.GetRPTFilePath(System.IO.Path.Combine(Environment.CurrentDirectory, "RPT"), gReportInfo.Id);
                                Hashtable htReportParams = new Hashtable();
                                htReportParams.Add("@gMaestraIds", oMaestraInfo.ID.ToString());
                                using (ReportDocument ReportDoc = CLS_Report.LoadRPT(gDirectory, htReportParams))
                                {
                                    ReportDoc.ExportToDisk(ExportFormatType.PortableDocFormat, strPath);
                                }
                                //eliminar Codigo QR
                                qrBAL.DeleteQRCode(99, oMaestraInfo.ID);


                            }


                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }


                            if (!String.IsNullOrEmpty(falloPDF))
                                throw new Exception(falloPDF);
                            else
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    } 
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + "\n" + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        private void ExpandbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.ImportGrid1View.ExpandAllGroups();
        }

        private void ColapsebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.ImportGrid1View.CollapseAllGroups();
        }

        private void FilterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.ImportGrid1View.OptionsView.ShowAutoFilterRow = !this.ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        private void SearchbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (ImportGrid1View.IsFindPanelVisible)
            {
                ImportGrid1View.HideFindPanel();
            }
            else
            {
                ImportGrid1View.ShowFindPanel();
            }
        }

        private void ExportExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ImportGrid2Control1);
        }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            this.ImportGrid1View.ShowPrintPreview();
        }

        #endregion

        private void AgrupacionBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            gMaestraInfoList.Add(this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
                        }
                        if (gMaestraInfoList.Count > 0)
                        {
                            using (xANC140010 _xANC140010 = new xANC140010())
                            {
                                _xANC140010.gMaestraInfoList = gMaestraInfoList;
                                _xANC140010.ShowDialog();
                            }
                            reloadData();
                        }                     
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }               

        private void CambiarañoBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        if (MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                gMaestraInfoList.Add(this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);
                            }
                            if (gMaestraInfoList.Count > 0)
                            {
                                using (xANC150010 _xANC150010 = new xANC150010())
                                {
                                    _xANC150010.gMaestraInfoList = gMaestraInfoList;
                                    _xANC150010.gMaestraBal = m_gMaestraBAL;
                                    _xANC150010.CurrentSatellite = xANC110012.SatelliteType.AuditaNET;
                                    _xANC150010.ShowDialog();
                                }
                                reloadData();
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        

        private void ShowInfobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (ImportGrid1View.OptionsView.ShowPreview)
            {
                ImportGrid1View.OptionsView.ShowPreview = false;
            }
            else
            {
                ImportGrid1View.OptionsView.ShowPreview = true;
            }
        }

        private void CancelarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && this.TempGridCheckMarkSelection.SelectedCount > 0 && !this.TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        CLS_gMaestraSAT_BAL oMaestraBAL = new CLS_gMaestraSAT_BAL();
                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Asterisk) == System.Windows.Forms.DialogResult.Yes)
                        {
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo gMaestraInfo = this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                if (gMaestraInfo != null)
                                {
                                    gMaestraInfo.IsValid = false;
                                    gMaestraInfo.Cancelado = true;
                                    gMaestraInfo.Informacion = "Cancelado";
                                    m_gMaestraBAL.Save(gMaestraInfo);
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", gMaestraInfo.Serie, gMaestraInfo.Folio), string.Empty, 0, "Cancelada OK", gMaestraInfo.Origen, string.Empty);
                                }
                            }
                            // Actualizar la grid con los cambios de cancelación.
                            bEnableEvents = true;
                            this.SearchSimpleButton.PerformClick();
                            bEnableEvents = false;
                        }                        
                    }
                }
                catch (System.Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Infromación", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                }
            }
        }

        private void ImportGrid1View_RowStyle(object sender, RowStyleEventArgs e)
        {
            if (e.RowHandle >= 0 && Convert.ToBoolean(ImportGrid1View.GetRowCellValue(e.RowHandle, ImportGrid1View.Columns["Cancelado"])))
            {
                e.Appearance.BackColor = System.Drawing.Color.Salmon;
                e.Appearance.BackColor2 = System.Drawing.Color.SeaShell;
            }
        }

        private void ExportarZalbenobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            CLS_GeneralConfig_BAL oGeneralConfigBAL = new CLS_GeneralConfig_BAL();
            CLS_GeneralConfig_Info Info = oGeneralConfigBAL.GetGeneralConfigInfo();
            string StringProyZalbeno = BuscaConexionZalbeno(Convert.ToInt32(Info.IDProyZalbeno));
            if (!string.IsNullOrEmpty(StringProyZalbeno))
            {
                ExisteConexion = VerificaConexionZalbeno(StringProyZalbeno);

                if (ExisteConexion == true)
                {

                    BaseVacia = CompruebaBaseVaciaZalbeno(StringProyZalbeno);
                    if (BaseVacia == true)
                    {
                        string StringBDzalbeno = BuscaBaseDatosZalbeno(Convert.ToInt32(Info.IDProyZalbeno));
                    }
                    else
                    {
                        MessageBox.Show("Error la Base de Datos Zalbeno no Esta Vacia o no es la Base para Exportar XML.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }
                }
                else
                {
                    MessageBox.Show("Error en Conexion a Base de Datos Zalbeno.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("No fue Posible Obtener la Información del Proyecto Zalbeno.","Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project oProject = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy oBase = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                oBase.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo oProjInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();             
                oProjInfo = oBase.GetProject(IDproy);
                if (oProjInfo != null)
                {
                    CLS_Config99 Info = new CLS_Config99();
                    string StringProy = oProject.GetConnectionStringsObject(oProjInfo).SystemConnectionString;
                    return(StringProy);
                }
                return("");
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
            
        }

        private string BuscaBaseDatosZalbeno(int IDproy)
        {
            try
            {
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project oProject = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy oBase = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy();
                oBase.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo oProjInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                oProjInfo = oBase.GetProject(IDproy);
                if (oProjInfo != null)
                {
                    CLS_Config99 Info = new CLS_Config99();
                    string StringBDZalbeno = oProject.GetConnectionStringsObject(oProjInfo).DbSystem;

                    return (StringBDZalbeno);
                }
                return ("");
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        private bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_BAL oEsp = new CLS_ExportarZalbeno_BAL();
            return oEsp.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_BAL oEsp = new CLS_ExportarZalbeno_BAL();
            return oEsp.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        private void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            
            CLS_GeneralConfig_BAL oGeneralConfigBAL = new CLS_GeneralConfig_BAL();
            CLS_GeneralConfig_Info Info = oGeneralConfigBAL.GetGeneralConfigInfo();
            string x = "0";
            if (!string.IsNullOrEmpty(Info.IDProyZalbeno))
            {
                x = Info.IDProyZalbeno;
            }
            string StringProyZalbeno = BuscaConexionZalbeno(Convert.ToInt32(x));
            if (!string.IsNullOrEmpty(StringProyZalbeno))
            {
                ExisteConexion = VerificaConexionZalbeno(StringProyZalbeno);

                if (ExisteConexion == true)
                {

                    BaseVacia = CompruebaBaseVaciaZalbeno(StringProyZalbeno);
                    if (BaseVacia == true)
                    {
                        ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                        ExportarZalbenobarButtonItem.Enabled = true;


                    }
                    else
                    {
                        MessageBox.Show("Error la Base de Datos Zalbeno no Esta Vacia o no es la Base para Exportar XML.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                    }
                }
                else
                {

                    MessageBox.Show("Error en Conexion a Base de Datos Zalbeno.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("No fue Posible Obtener la Información del Proyecto Zalbeno.", "Información", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
            }
        }

       // Configuración personalizada del grid
        private void ImportGrid1View_Layout(object sender, EventArgs e)
        {
            try
            {
                var xtraGridLayout = new CLS_xtraGridControl();                
                xtraGridLayout.SaveDevexpressLayout(GetNameLayout(OrigenSeleccionado), ImportGrid1View);
            }
            catch
            { }
        }

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components;
        internal DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        internal DevExpress.XtraGrid.GridControl ImportGrid2Control1;
        internal DevExpress.XtraGrid.Views.Grid.GridView ImportGrid1View;
        internal DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn OrigenGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn SerieGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FolioGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RFCEmisorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RFCReceptorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn TotalGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn AgrupacionGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit AgrupacionRepositoryItemLookUpEdit;
        internal DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn RazonSocialReceptorGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn UUIDGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn SubTotalGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn IvaGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn MonedaGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn IsCancelledGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsCancelledRepositoryItemCheckEdit;
        internal DevExpress.XtraGrid.Columns.GridColumn MessageGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit RepositoryItemMemoEdit1;
        internal DevExpress.XtraGrid.Columns.GridColumn IsValidGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsValidRepositoryItemCheckEdit;
        internal DevExpress.XtraGrid.Columns.GridColumn TipoNominaGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn PeriodicidadGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FechaPagoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn PolizaGeneradaGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit PolizaGeneradaRepositoryItemCheckEdit;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit RPTRepositoryItemLookUpEdit;
        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        internal DevExpress.XtraEditors.SpinEdit AnioSpinEdit;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup VisoresribbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem SeleccionarSINFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerXMLbarButtonItem;
        private DevExpress.Utils.ImageCollection Largeimage;
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion1;
        private DevExpress.XtraBars.BarButtonItem VerPrintFormatBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem AgrupacionBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CambiarañoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CancelarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowInfobarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExpandbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ColapsebarButtonItem;
        private DevExpress.XtraBars.BarButtonItem FilterbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportExcelbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup DownloadsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ToolsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsribbonPageGroup;
        private DevExpress.XtraGrid.Columns.GridColumn FechaEmisiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescuentoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PorcentajeISHGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn ImporteISHGridColumn;
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;
        private DevExpress.XtraBars.BarButtonItem DownLoadPDFbarButtonItem;
        internal DevExpress.XtraGrid.Columns.GridColumn VersionGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FormaDePagoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn MetodoDePagoGridColumn;
        private DevExpress.XtraBars.BarButtonItem ExportarZalbenobarButtonItem;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        private DevExpress.XtraGrid.Columns.GridColumn AddendagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoGridColumn;
        private DevExpress.XtraBars.BarButtonItem TrabajadoresZalbenobarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioGridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC110010));
            this.RibbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.splitContainerControl1 = new DevExpress.XtraEditors.SplitContainerControl();
            this.ImportGrid2Control1 = new DevExpress.XtraGrid.GridControl();
            this.ImportGrid1View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigenGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SerieGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaEmisiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescuentoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AgrupacionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AgrupacionRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.TipoComprobanteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SubTotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IvaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsCancelledGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.MessageGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemMemoEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit();
            this.IsValidGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsValidRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.TipoNominaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PeriodicidadGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGeneradaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGeneradaRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.PorcentajeISHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteISHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VersionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FormaDePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MetodoDePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AddendagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.MontoPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoCambioGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RPTRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.IsCancelledRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.OpcionesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.VisoresribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.VerXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VerPrintFormatBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DownloadXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownLoadPDFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ToolsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AgrupacionBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CambiarañoBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CancelarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowInfobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarZalbenobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.TrabajadoresZalbenobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExpandbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ColapsebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.FilterbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SeleccionarSINFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.OrigenlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).BeginInit();
            this.splitContainerControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid2Control1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid1View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgrupacionRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemMemoEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsValidRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PolizaGeneradaRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RPTRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsCancelledRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SeleccionarSINFbarButtonItem,
            this.VerXMLbarButtonItem,
            this.VerPrintFormatBarButtonItem,
            this.DownloadXMLbarButtonItem,
            this.AgrupacionBarButtonItem,
            this.CambiarañoBarButtonItem,
            this.CancelarbarButtonItem,
            this.ShowInfobarButtonItem,
            this.ExpandbarButtonItem,
            this.ColapsebarButtonItem,
            this.FilterbarButtonItem,
            this.SearchbarButtonItem,
            this.ExportExcelbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.DownLoadPDFbarButtonItem,
            this.ExportarZalbenobarButtonItem,
            this.TrabajadoresZalbenobarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 29;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OpcionesribbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(1018, 154);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.OrigenlabelControl);
            this.ClientPanel.Controls.Add(this.splitContainerControl1);
            this.ClientPanel.Controls.Add(this.MonthComboBoxEdit);
            this.ClientPanel.Controls.Add(this.LabelControl2);
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.SearchSimpleButton);
            this.ClientPanel.Controls.Add(this.AnioSpinEdit);
            this.ClientPanel.Location = new System.Drawing.Point(0, 154);
            this.ClientPanel.Size = new System.Drawing.Size(1018, 387);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "filter.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(6, "toggle_collapse_alt.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(7, "toggle_expand_alt.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(8, "download.png");
            // 
            // RibbonPage1
            // 
            this.RibbonPage1.Name = "RibbonPage1";
            this.RibbonPage1.Text = "Opciones";
            // 
            // MonthComboBoxEdit
            // 
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(192, 6);
            this.MonthComboBoxEdit.MenuManager = this.RibbonControl;
            this.MonthComboBoxEdit.Name = "MonthComboBoxEdit";
            this.MonthComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MonthComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MonthComboBoxEdit.Size = new System.Drawing.Size(100, 22);
            this.MonthComboBoxEdit.TabIndex = 17;
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(163, 9);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(23, 13);
            this.LabelControl2.TabIndex = 16;
            this.LabelControl2.Text = "Mes:";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(9, 9);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(23, 13);
            this.LabelControl1.TabIndex = 15;
            this.LabelControl1.Text = "Año:";
            // 
            // AnioSpinEdit
            // 
            this.AnioSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AnioSpinEdit.Location = new System.Drawing.Point(41, 6);
            this.AnioSpinEdit.MenuManager = this.RibbonControl;
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.AnioSpinEdit.Properties.IsFloatValue = false;
            this.AnioSpinEdit.Properties.Mask.EditMask = "F00";
            this.AnioSpinEdit.Size = new System.Drawing.Size(100, 22);
            this.AnioSpinEdit.TabIndex = 13;
            // 
            // splitContainerControl1
            // 
            this.splitContainerControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainerControl1.Location = new System.Drawing.Point(0, 32);
            this.splitContainerControl1.Name = "splitContainerControl1";
            this.splitContainerControl1.Panel1.Text = "Panel1";
            this.splitContainerControl1.Panel2.Controls.Add(this.ImportGrid2Control1);
            this.splitContainerControl1.Panel2.Text = "Panel2";
            this.splitContainerControl1.Size = new System.Drawing.Size(1018, 352);
            this.splitContainerControl1.SplitterPosition = 493;
            this.splitContainerControl1.TabIndex = 18;
            this.splitContainerControl1.Text = "splitContainerControl1";
            // 
            // ImportGrid2Control1
            // 
            this.ImportGrid2Control1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ImportGrid2Control1.Location = new System.Drawing.Point(0, 0);
            this.ImportGrid2Control1.MainView = this.ImportGrid1View;
            this.ImportGrid2Control1.MenuManager = this.RibbonControl;
            this.ImportGrid2Control1.Name = "ImportGrid2Control1";
            this.ImportGrid2Control1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.AgrupacionRepositoryItemLookUpEdit,
            this.RPTRepositoryItemLookUpEdit,
            this.IsCancelledRepositoryItemCheckEdit,
            this.RepositoryItemMemoEdit1,
            this.IsValidRepositoryItemCheckEdit,
            this.PolizaGeneradaRepositoryItemCheckEdit,
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2});
            this.ImportGrid2Control1.Size = new System.Drawing.Size(519, 352);
            this.ImportGrid2Control1.TabIndex = 16;
            this.ImportGrid2Control1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ImportGrid1View});
            // 
            // ImportGrid1View
            // 
            this.ImportGrid1View.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.OrigenGridColumn,
            this.SerieGridColumn,
            this.FolioGridColumn,
            this.FechaPagoGridColumn,
            this.FechaEmisiongridColumn,
            this.FechaTimbradoGridColumn,
            this.RFCEmisorGridColumn,
            this.RFCReceptorGridColumn,
            this.DescuentoGridColumn,
            this.TotalGridColumn,
            this.AgrupacionGridColumn,
            this.TipoComprobanteGridColumn,
            this.RazonSocialEmisorGridColumn,
            this.RazonSocialReceptorGridColumn,
            this.UUIDGridColumn,
            this.SubTotalGridColumn,
            this.IvaGridColumn,
            this.MonedaGridColumn,
            this.IsCancelledGridColumn,
            this.MessageGridColumn,
            this.IsValidGridColumn,
            this.TipoNominaGridColumn,
            this.PeriodicidadGridColumn,
            this.PolizaGeneradaGridColumn,
            this.PorcentajeISHGridColumn,
            this.ImporteISHGridColumn,
            this.VersionGridColumn,
            this.FormaDePagoGridColumn,
            this.MetodoDePagoGridColumn,
            this.AddendagridColumn,
            this.MontoPagoGridColumn,
            this.TipoCambioGridColumn});
            this.ImportGrid1View.CustomizationFormBounds = new System.Drawing.Rectangle(816, 516, 208, 168);
            this.ImportGrid1View.GridControl = this.ImportGrid2Control1;
            this.ImportGrid1View.GroupCount = 2;
            this.ImportGrid1View.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", this.TotalGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "Id", this.IdGridColumn, "{0} Registros"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", this.SubTotalGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", this.IvaGridColumn, "{0:C}")});
            this.ImportGrid1View.Name = "ImportGrid1View";
            this.ImportGrid1View.OptionsBehavior.Editable = false;
            this.ImportGrid1View.OptionsBehavior.ReadOnly = true;
            this.ImportGrid1View.OptionsView.ShowFooter = true;
            this.ImportGrid1View.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.OrigenGridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.TipoComprobanteGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.ImportGrid1View.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ImportGrid1View_RowStyle);
            this.ImportGrid1View.CustomColumnDisplayText += new DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventHandler(this.ImportGrid1View_CustomColumnDisplayText);
            this.ImportGrid1View.Layout += new System.EventHandler(this.ImportGrid1View_Layout);
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.FieldName = "ID";
            this.IdGridColumn.Name = "IdGridColumn";
            this.IdGridColumn.OptionsColumn.ReadOnly = true;
            this.IdGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ID", "{0} Registros")});
            this.IdGridColumn.Visible = true;
            this.IdGridColumn.VisibleIndex = 0;
            this.IdGridColumn.Width = 66;
            // 
            // OrigenGridColumn
            // 
            this.OrigenGridColumn.Caption = "Origen";
            this.OrigenGridColumn.FieldName = "Origen";
            this.OrigenGridColumn.Name = "OrigenGridColumn";
            this.OrigenGridColumn.OptionsColumn.ReadOnly = true;
            this.OrigenGridColumn.Visible = true;
            this.OrigenGridColumn.VisibleIndex = 0;
            // 
            // SerieGridColumn
            // 
            this.SerieGridColumn.Caption = "Serie";
            this.SerieGridColumn.FieldName = "Serie";
            this.SerieGridColumn.Name = "SerieGridColumn";
            this.SerieGridColumn.OptionsColumn.ReadOnly = true;
            this.SerieGridColumn.Visible = true;
            this.SerieGridColumn.VisibleIndex = 1;
            this.SerieGridColumn.Width = 31;
            // 
            // FolioGridColumn
            // 
            this.FolioGridColumn.Caption = "Folio";
            this.FolioGridColumn.FieldName = "Folio";
            this.FolioGridColumn.Name = "FolioGridColumn";
            this.FolioGridColumn.OptionsColumn.ReadOnly = true;
            this.FolioGridColumn.Visible = true;
            this.FolioGridColumn.VisibleIndex = 2;
            this.FolioGridColumn.Width = 28;
            // 
            // FechaPagoGridColumn
            // 
            this.FechaPagoGridColumn.Caption = "Fecha Pago";
            this.FechaPagoGridColumn.FieldName = "FechaPago";
            this.FechaPagoGridColumn.Name = "FechaPagoGridColumn";
            this.FechaPagoGridColumn.Visible = true;
            this.FechaPagoGridColumn.VisibleIndex = 3;
            // 
            // FechaEmisiongridColumn
            // 
            this.FechaEmisiongridColumn.Caption = "Fecha Emisión";
            this.FechaEmisiongridColumn.DisplayFormat.FormatString = "G";
            this.FechaEmisiongridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaEmisiongridColumn.FieldName = "FechaFacturacion";
            this.FechaEmisiongridColumn.Name = "FechaEmisiongridColumn";
            this.FechaEmisiongridColumn.OptionsColumn.ReadOnly = true;
            this.FechaEmisiongridColumn.Visible = true;
            this.FechaEmisiongridColumn.VisibleIndex = 4;
            this.FechaEmisiongridColumn.Width = 29;
            // 
            // FechaTimbradoGridColumn
            // 
            this.FechaTimbradoGridColumn.Caption = "Fecha Timbrado";
            this.FechaTimbradoGridColumn.DisplayFormat.FormatString = "G";
            this.FechaTimbradoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradoGridColumn.FieldName = "FechaTimbrado";
            this.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn";
            this.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaTimbradoGridColumn.Visible = true;
            this.FechaTimbradoGridColumn.VisibleIndex = 5;
            this.FechaTimbradoGridColumn.Width = 28;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 6;
            this.RFCEmisorGridColumn.Width = 28;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 8;
            this.RFCReceptorGridColumn.Width = 28;
            // 
            // DescuentoGridColumn
            // 
            this.DescuentoGridColumn.Caption = "Descuento";
            this.DescuentoGridColumn.DisplayFormat.FormatString = "C";
            this.DescuentoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.DescuentoGridColumn.FieldName = "Descuento";
            this.DescuentoGridColumn.Name = "DescuentoGridColumn";
            this.DescuentoGridColumn.OptionsColumn.ReadOnly = true;
            this.DescuentoGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descuento", "{0:C}")});
            this.DescuentoGridColumn.Visible = true;
            this.DescuentoGridColumn.VisibleIndex = 11;
            this.DescuentoGridColumn.Width = 29;
            // 
            // TotalGridColumn
            // 
            this.TotalGridColumn.Caption = "Total";
            this.TotalGridColumn.DisplayFormat.FormatString = "C";
            this.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalGridColumn.FieldName = "Total";
            this.TotalGridColumn.Name = "TotalGridColumn";
            this.TotalGridColumn.OptionsColumn.ReadOnly = true;
            this.TotalGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:C}")});
            this.TotalGridColumn.Visible = true;
            this.TotalGridColumn.VisibleIndex = 12;
            this.TotalGridColumn.Width = 29;
            // 
            // AgrupacionGridColumn
            // 
            this.AgrupacionGridColumn.Caption = "Agrupación";
            this.AgrupacionGridColumn.ColumnEdit = this.AgrupacionRepositoryItemLookUpEdit;
            this.AgrupacionGridColumn.FieldName = "AgrupacionId";
            this.AgrupacionGridColumn.Name = "AgrupacionGridColumn";
            this.AgrupacionGridColumn.OptionsColumn.AllowEdit = false;
            // 
            // AgrupacionRepositoryItemLookUpEdit
            // 
            this.AgrupacionRepositoryItemLookUpEdit.AutoHeight = false;
            this.AgrupacionRepositoryItemLookUpEdit.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AgrupacionRepositoryItemLookUpEdit.Columns.AddRange(new DevExpress.XtraEditors.Controls.LookUpColumnInfo[] {
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("Nombre", "Nombre")});
            this.AgrupacionRepositoryItemLookUpEdit.Name = "AgrupacionRepositoryItemLookUpEdit";
            this.AgrupacionRepositoryItemLookUpEdit.NullText = " ";
            this.AgrupacionRepositoryItemLookUpEdit.ReadOnly = true;
            // 
            // TipoComprobanteGridColumn
            // 
            this.TipoComprobanteGridColumn.Caption = "Tipo comprobante";
            this.TipoComprobanteGridColumn.FieldName = "TipoComprobante";
            this.TipoComprobanteGridColumn.Name = "TipoComprobanteGridColumn";
            this.TipoComprobanteGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoComprobanteGridColumn.Visible = true;
            this.TipoComprobanteGridColumn.VisibleIndex = 0;
            // 
            // RazonSocialEmisorGridColumn
            // 
            this.RazonSocialEmisorGridColumn.Caption = "Razon Social Emisor";
            this.RazonSocialEmisorGridColumn.FieldName = "RazonSocialEmisor";
            this.RazonSocialEmisorGridColumn.Name = "RazonSocialEmisorGridColumn";
            this.RazonSocialEmisorGridColumn.Visible = true;
            this.RazonSocialEmisorGridColumn.VisibleIndex = 7;
            this.RazonSocialEmisorGridColumn.Width = 27;
            // 
            // RazonSocialReceptorGridColumn
            // 
            this.RazonSocialReceptorGridColumn.Caption = "Razon Social Receptor";
            this.RazonSocialReceptorGridColumn.FieldName = "RazonSocialReceptor";
            this.RazonSocialReceptorGridColumn.Name = "RazonSocialReceptorGridColumn";
            this.RazonSocialReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RazonSocialReceptorGridColumn.Visible = true;
            this.RazonSocialReceptorGridColumn.VisibleIndex = 9;
            this.RazonSocialReceptorGridColumn.Width = 28;
            // 
            // UUIDGridColumn
            // 
            this.UUIDGridColumn.Caption = "UUID";
            this.UUIDGridColumn.FieldName = "uuid";
            this.UUIDGridColumn.Name = "UUIDGridColumn";
            this.UUIDGridColumn.Visible = true;
            this.UUIDGridColumn.VisibleIndex = 10;
            this.UUIDGridColumn.Width = 28;
            // 
            // SubTotalGridColumn
            // 
            this.SubTotalGridColumn.Caption = "Subtotal";
            this.SubTotalGridColumn.DisplayFormat.FormatString = "C";
            this.SubTotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.SubTotalGridColumn.FieldName = "Subtotal";
            this.SubTotalGridColumn.Name = "SubTotalGridColumn";
            this.SubTotalGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", "{0:C}")});
            // 
            // IvaGridColumn
            // 
            this.IvaGridColumn.Caption = "IVA";
            this.IvaGridColumn.DisplayFormat.FormatString = "C";
            this.IvaGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.IvaGridColumn.FieldName = "Iva";
            this.IvaGridColumn.Name = "IvaGridColumn";
            this.IvaGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", "{0:C}")});
            // 
            // MonedaGridColumn
            // 
            this.MonedaGridColumn.Caption = "Moneda";
            this.MonedaGridColumn.FieldName = "Moneda";
            this.MonedaGridColumn.Name = "MonedaGridColumn";
            this.MonedaGridColumn.OptionsColumn.AllowEdit = false;
            this.MonedaGridColumn.OptionsColumn.ReadOnly = true;
            this.MonedaGridColumn.Visible = true;
            this.MonedaGridColumn.VisibleIndex = 13;
            this.MonedaGridColumn.Width = 29;
            // 
            // IsCancelledGridColumn
            // 
            this.IsCancelledGridColumn.Caption = "Cancelada";
            this.IsCancelledGridColumn.ColumnEdit = this.repositoryItemCheckEdit2;
            this.IsCancelledGridColumn.FieldName = "Cancelado";
            this.IsCancelledGridColumn.Name = "IsCancelledGridColumn";
            this.IsCancelledGridColumn.OptionsColumn.AllowEdit = false;
            this.IsCancelledGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // MessageGridColumn
            // 
            this.MessageGridColumn.Caption = "Información";
            this.MessageGridColumn.ColumnEdit = this.RepositoryItemMemoEdit1;
            this.MessageGridColumn.FieldName = "Informacion";
            this.MessageGridColumn.Name = "MessageGridColumn";
            this.MessageGridColumn.OptionsColumn.AllowEdit = false;
            this.MessageGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // RepositoryItemMemoEdit1
            // 
            this.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1";
            // 
            // IsValidGridColumn
            // 
            this.IsValidGridColumn.Caption = "Es Valida";
            this.IsValidGridColumn.ColumnEdit = this.IsValidRepositoryItemCheckEdit;
            this.IsValidGridColumn.FieldName = "IsValid";
            this.IsValidGridColumn.Name = "IsValidGridColumn";
            this.IsValidGridColumn.OptionsColumn.AllowEdit = false;
            this.IsValidGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // IsValidRepositoryItemCheckEdit
            // 
            this.IsValidRepositoryItemCheckEdit.AutoHeight = false;
            this.IsValidRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
            this.IsValidRepositoryItemCheckEdit.Name = "IsValidRepositoryItemCheckEdit";
            // 
            // TipoNominaGridColumn
            // 
            this.TipoNominaGridColumn.Caption = "Tipo Nomina";
            this.TipoNominaGridColumn.FieldName = "TipoNomina";
            this.TipoNominaGridColumn.Name = "TipoNominaGridColumn";
            // 
            // PeriodicidadGridColumn
            // 
            this.PeriodicidadGridColumn.Caption = "Periodicidad";
            this.PeriodicidadGridColumn.FieldName = "PeriodicidadPago";
            this.PeriodicidadGridColumn.Name = "PeriodicidadGridColumn";
            // 
            // PolizaGeneradaGridColumn
            // 
            this.PolizaGeneradaGridColumn.Caption = "¿Poliza Generada?";
            this.PolizaGeneradaGridColumn.ColumnEdit = this.PolizaGeneradaRepositoryItemCheckEdit;
            this.PolizaGeneradaGridColumn.FieldName = "PolizaGenerada";
            this.PolizaGeneradaGridColumn.Name = "PolizaGeneradaGridColumn";
            this.PolizaGeneradaGridColumn.OptionsColumn.AllowEdit = false;
            this.PolizaGeneradaGridColumn.OptionsColumn.AllowFocus = false;
            this.PolizaGeneradaGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // PolizaGeneradaRepositoryItemCheckEdit
            // 
            this.PolizaGeneradaRepositoryItemCheckEdit.AutoHeight = false;
            this.PolizaGeneradaRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
            this.PolizaGeneradaRepositoryItemCheckEdit.Name = "PolizaGeneradaRepositoryItemCheckEdit";
            // 
            // PorcentajeISHGridColumn
            // 
            this.PorcentajeISHGridColumn.Caption = "Porcentaje ISH";
            this.PorcentajeISHGridColumn.FieldName = "ISHPorcentaje";
            this.PorcentajeISHGridColumn.Name = "PorcentajeISHGridColumn";
            this.PorcentajeISHGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // ImporteISHGridColumn
            // 
            this.ImporteISHGridColumn.Caption = "Importe ISH";
            this.ImporteISHGridColumn.DisplayFormat.FormatString = "C";
            this.ImporteISHGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImporteISHGridColumn.FieldName = "ISHImporte";
            this.ImporteISHGridColumn.Name = "ImporteISHGridColumn";
            this.ImporteISHGridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteISHGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ISHImporte", "{0:C}")});
            // 
            // VersionGridColumn
            // 
            this.VersionGridColumn.Caption = "Versión";
            this.VersionGridColumn.FieldName = "VersionCFDI";
            this.VersionGridColumn.Name = "VersionGridColumn";
            this.VersionGridColumn.OptionsColumn.ReadOnly = true;
            this.VersionGridColumn.Visible = true;
            this.VersionGridColumn.VisibleIndex = 15;
            this.VersionGridColumn.Width = 29;
            // 
            // FormaDePagoGridColumn
            // 
            this.FormaDePagoGridColumn.Caption = "Forma de Pago";
            this.FormaDePagoGridColumn.FieldName = "FormaDePago";
            this.FormaDePagoGridColumn.Name = "FormaDePagoGridColumn";
            this.FormaDePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.FormaDePagoGridColumn.Visible = true;
            this.FormaDePagoGridColumn.VisibleIndex = 16;
            this.FormaDePagoGridColumn.Width = 40;
            // 
            // MetodoDePagoGridColumn
            // 
            this.MetodoDePagoGridColumn.Caption = "Método De Pago";
            this.MetodoDePagoGridColumn.FieldName = "MetodoDePago";
            this.MetodoDePagoGridColumn.Name = "MetodoDePagoGridColumn";
            this.MetodoDePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.MetodoDePagoGridColumn.Visible = true;
            this.MetodoDePagoGridColumn.VisibleIndex = 17;
            this.MetodoDePagoGridColumn.Width = 40;
            // 
            // AddendagridColumn
            // 
            this.AddendagridColumn.Caption = "Addenda";
            this.AddendagridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.AddendagridColumn.FieldName = "Addenda";
            this.AddendagridColumn.Name = "AddendagridColumn";
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // MontoPagoGridColumn
            // 
            this.MontoPagoGridColumn.Caption = "Monto Pago";
            this.MontoPagoGridColumn.DisplayFormat.FormatString = "C";
            this.MontoPagoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.MontoPagoGridColumn.FieldName = "MontoPago";
            this.MontoPagoGridColumn.Name = "MontoPagoGridColumn";
            // 
            // TipoCambioGridColumn
            // 
            this.TipoCambioGridColumn.Caption = "Tipo de Cambio";
            this.TipoCambioGridColumn.FieldName = "TipoDeCambio";
            this.TipoCambioGridColumn.Name = "TipoCambioGridColumn";
            this.TipoCambioGridColumn.OptionsColumn.AllowEdit = false;
            this.TipoCambioGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoCambioGridColumn.Visible = true;
            this.TipoCambioGridColumn.VisibleIndex = 14;
            // 
            // RPTRepositoryItemLookUpEdit
            // 
            this.RPTRepositoryItemLookUpEdit.Name = "RPTRepositoryItemLookUpEdit";
            // 
            // IsCancelledRepositoryItemCheckEdit
            // 
            this.IsCancelledRepositoryItemCheckEdit.AutoHeight = false;
            this.IsCancelledRepositoryItemCheckEdit.Caption = "";
            this.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
            this.IsCancelledRepositoryItemCheckEdit.Name = "IsCancelledRepositoryItemCheckEdit";
            // 
            // OpcionesribbonPage
            // 
            this.OpcionesribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.VisoresribbonPageGroup,
            this.DownloadsribbonPageGroup,
            this.ToolsribbonPageGroup,
            this.OptionsribbonPageGroup});
            this.OpcionesribbonPage.Name = "OpcionesribbonPage";
            this.OpcionesribbonPage.Text = "Opcciones";
            // 
            // VisoresribbonPageGroup
            // 
            this.VisoresribbonPageGroup.ItemLinks.Add(this.VerXMLbarButtonItem);
            this.VisoresribbonPageGroup.ItemLinks.Add(this.VerPrintFormatBarButtonItem);
            this.VisoresribbonPageGroup.Name = "VisoresribbonPageGroup";
            this.VisoresribbonPageGroup.Text = "Visores";
            // 
            // VerXMLbarButtonItem
            // 
            this.VerXMLbarButtonItem.Caption = "Ver XML";
            this.VerXMLbarButtonItem.Id = 10;
            this.VerXMLbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.VerXMLbarButtonItem.Name = "VerXMLbarButtonItem";
            this.VerXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerXMLbarButtonItem_ItemClick);
            // 
            // VerPrintFormatBarButtonItem
            // 
            this.VerPrintFormatBarButtonItem.Caption = "Ver Formato";
            this.VerPrintFormatBarButtonItem.Id = 11;
            this.VerPrintFormatBarButtonItem.ImageOptions.LargeImageIndex = 9;
            this.VerPrintFormatBarButtonItem.Name = "VerPrintFormatBarButtonItem";
            this.VerPrintFormatBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerPrintFormatBarButtonItem_ItemClick);
            // 
            // DownloadsribbonPageGroup
            // 
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownloadXMLbarButtonItem);
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownLoadPDFbarButtonItem);
            this.DownloadsribbonPageGroup.Name = "DownloadsribbonPageGroup";
            this.DownloadsribbonPageGroup.Text = "Descargas";
            // 
            // DownloadXMLbarButtonItem
            // 
            this.DownloadXMLbarButtonItem.Caption = "Descargar XML";
            this.DownloadXMLbarButtonItem.Id = 12;
            this.DownloadXMLbarButtonItem.ImageOptions.ImageIndex = 8;
            this.DownloadXMLbarButtonItem.Name = "DownloadXMLbarButtonItem";
            this.DownloadXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadXMLbarButtonItem_ItemClick);
            // 
            // DownLoadPDFbarButtonItem
            // 
            this.DownLoadPDFbarButtonItem.Caption = "Descargar PDF";
            this.DownLoadPDFbarButtonItem.Id = 25;
            this.DownLoadPDFbarButtonItem.ImageOptions.ImageIndex = 8;
            this.DownLoadPDFbarButtonItem.Name = "DownLoadPDFbarButtonItem";
            this.DownLoadPDFbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownLoadPDFbarButtonItem_ItemClick);
            // 
            // ToolsribbonPageGroup
            // 
            this.ToolsribbonPageGroup.ItemLinks.Add(this.AgrupacionBarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.CambiarañoBarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.CancelarbarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ShowInfobarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ExportarZalbenobarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.TrabajadoresZalbenobarButtonItem);
            this.ToolsribbonPageGroup.Name = "ToolsribbonPageGroup";
            this.ToolsribbonPageGroup.Text = "Herramientas";
            // 
            // AgrupacionBarButtonItem
            // 
            this.AgrupacionBarButtonItem.Caption = "Cambiar Agrupación";
            this.AgrupacionBarButtonItem.Id = 13;
            this.AgrupacionBarButtonItem.ImageOptions.LargeImageIndex = 7;
            this.AgrupacionBarButtonItem.Name = "AgrupacionBarButtonItem";
            this.AgrupacionBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AgrupacionBarButtonItem_ItemClick);
            // 
            // CambiarañoBarButtonItem
            // 
            this.CambiarañoBarButtonItem.Caption = "Cambiar Mes o Año";
            this.CambiarañoBarButtonItem.Id = 14;
            this.CambiarañoBarButtonItem.ImageOptions.LargeImageIndex = 8;
            this.CambiarañoBarButtonItem.Name = "CambiarañoBarButtonItem";
            this.CambiarañoBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CambiarañoBarButtonItem_ItemClick);
            // 
            // CancelarbarButtonItem
            // 
            this.CancelarbarButtonItem.Caption = "Cancelar";
            this.CancelarbarButtonItem.Id = 15;
            this.CancelarbarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.CancelarbarButtonItem.Name = "CancelarbarButtonItem";
            this.CancelarbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.CancelarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CancelarbarButtonItem_ItemClick);
            // 
            // ShowInfobarButtonItem
            // 
            this.ShowInfobarButtonItem.Caption = "Mostrar Información";
            this.ShowInfobarButtonItem.Id = 17;
            this.ShowInfobarButtonItem.ImageOptions.LargeImageIndex = 4;
            this.ShowInfobarButtonItem.Name = "ShowInfobarButtonItem";
            this.ShowInfobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ShowInfobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowInfobarButtonItem_ItemClick);
            // 
            // ExportarZalbenobarButtonItem
            // 
            this.ExportarZalbenobarButtonItem.Caption = "Exportar Zalbeno";
            this.ExportarZalbenobarButtonItem.Id = 27;
            this.ExportarZalbenobarButtonItem.ImageOptions.LargeImageIndex = 10;
            this.ExportarZalbenobarButtonItem.Name = "ExportarZalbenobarButtonItem";
            this.ExportarZalbenobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarZalbenobarButtonItem_ItemClick);
            // 
            // TrabajadoresZalbenobarButtonItem
            // 
            this.TrabajadoresZalbenobarButtonItem.Caption = "Trabajadores Zalbeno";
            this.TrabajadoresZalbenobarButtonItem.Id = 28;
            this.TrabajadoresZalbenobarButtonItem.ImageOptions.LargeImageIndex = 11;
            this.TrabajadoresZalbenobarButtonItem.Name = "TrabajadoresZalbenobarButtonItem";
            this.TrabajadoresZalbenobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.TrabajadoresZalbenobarButtonItem_ItemClick);
            // 
            // OptionsribbonPageGroup
            // 
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExpandbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ColapsebarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.FilterbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.SearchbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExportExcelbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.OptionsribbonPageGroup.Name = "OptionsribbonPageGroup";
            this.OptionsribbonPageGroup.Text = "Opciones Grid";
            // 
            // ExpandbarButtonItem
            // 
            this.ExpandbarButtonItem.Caption = "Expandir";
            this.ExpandbarButtonItem.Id = 19;
            this.ExpandbarButtonItem.ImageOptions.ImageIndex = 7;
            this.ExpandbarButtonItem.Name = "ExpandbarButtonItem";
            this.ExpandbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExpandbarButtonItem_ItemClick);
            // 
            // ColapsebarButtonItem
            // 
            this.ColapsebarButtonItem.Caption = "Colapsar";
            this.ColapsebarButtonItem.Id = 20;
            this.ColapsebarButtonItem.ImageOptions.ImageIndex = 6;
            this.ColapsebarButtonItem.Name = "ColapsebarButtonItem";
            this.ColapsebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ColapsebarButtonItem_ItemClick);
            // 
            // FilterbarButtonItem
            // 
            this.FilterbarButtonItem.Caption = "Filtrar";
            this.FilterbarButtonItem.Id = 21;
            this.FilterbarButtonItem.ImageOptions.ImageIndex = 5;
            this.FilterbarButtonItem.Name = "FilterbarButtonItem";
            this.FilterbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.FilterbarButtonItem_ItemClick);
            // 
            // SearchbarButtonItem
            // 
            this.SearchbarButtonItem.Caption = "Buscar";
            this.SearchbarButtonItem.Id = 22;
            this.SearchbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.SearchbarButtonItem.Name = "SearchbarButtonItem";
            this.SearchbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchbarButtonItem_ItemClick);
            // 
            // ExportExcelbarButtonItem
            // 
            this.ExportExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExportExcelbarButtonItem.Id = 23;
            this.ExportExcelbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExportExcelbarButtonItem.Name = "ExportExcelbarButtonItem";
            this.ExportExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportExcelbarButtonItem_ItemClick);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 24;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // SeleccionarSINFbarButtonItem
            // 
            this.SeleccionarSINFbarButtonItem.Caption = "Seleccionar";
            this.SeleccionarSINFbarButtonItem.Id = 9;
            this.SeleccionarSINFbarButtonItem.Name = "SeleccionarSINFbarButtonItem";
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size(32, 32);
            this.Largeimage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("Largeimage.ImageStream")));
            this.Largeimage.Images.SetKeyName(0, "xml.png");
            this.Largeimage.Images.SetKeyName(1, "document_print_preview.png");
            this.Largeimage.Images.SetKeyName(2, "excel.png");
            this.Largeimage.Images.SetKeyName(3, "search.png");
            this.Largeimage.Images.SetKeyName(4, "messages-icon.png");
            this.Largeimage.Images.SetKeyName(5, "cancel.png");
            this.Largeimage.Images.SetKeyName(6, "document_cancel.png");
            this.Largeimage.Images.SetKeyName(7, "Apps-file-manager-icon.png");
            this.Largeimage.Images.SetKeyName(8, "calendar_month.png");
            this.Largeimage.Images.SetKeyName(9, "report-icon.png");
            this.Largeimage.Images.SetKeyName(10, "desacumula.jpg");
            this.Largeimage.Images.SetKeyName(11, "Trabajadores.png");
            // 
            // OrigenlabelControl
            // 
            this.OrigenlabelControl.Location = new System.Drawing.Point(463, 9);
            this.OrigenlabelControl.Name = "OrigenlabelControl";
            this.OrigenlabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenlabelControl.TabIndex = 19;
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(318, 5);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 14;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // xANC110010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1018, 578);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC110010.IconOptions.Icon")));
            this.Name = "xANC110010";
            this.Text = "Comprobantes Importados";
            this.Activated += new System.EventHandler(this.xANC110010_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC110010_FormClosing);
            this.Load += new System.EventHandler(this.xANC110010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).EndInit();
            this.splitContainerControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid2Control1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid1View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgrupacionRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemMemoEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsValidRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PolizaGeneradaRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RPTRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsCancelledRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

    }    
}
