/*
 * Searches fiscal vouchers across the projects checked in ProyectcheckedComboBoxEdit and shows the
 * results in a DevExpress grid, one page at a time. GetPaginas asks the database of each checked
 * project for its page count, numbers the pages globally and keeps them in ListBusinesses.
 * GetComprobantes maps a global page back to one project and its local page, runs the voucher and
 * tax procedures and passes the rows on. MostrarEnGrid keeps only the origins granted by
 * LoadUserPermissions, which stores them in OrigenlabelControl. Each step reports through
 * callback.FireEvent with a StepCustom tag, and the last filter values are cached so an unchanged
 * search reuses the page table.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using DevExpress.XtraBars.Ribbon;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using System.Windows.Forms;
using DevExpress.XtraLayout.Utils;
using System.IO;
using System.Text;
using AuditaNET.Classes;
using DevExpress.XtraBars;
using AuditaNET.Properties;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using Ionic.Zip;
using DevExpress.XtraTreeList.Nodes.Operations;
using DevExpress.XtraEditors.Controls;
using System.Data;
using System.Xml;
using DevExpress.XtraRichEdit;
using DevExpress.Utils;
using DevExpress.Data;
using System.Diagnostics;
using DevExpress.XtraGrid.Views.Layout;
using System.Data.Common;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA;
using System.Security.Cryptography;

namespace AuditaNET.Forms
{
    public partial class xANC110014 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {

        public int SesionId { get; set; }
        private DataTable dtImpuestos = new DataTable();
        private DataTable dtFacturasImpuestos = new DataTable();
        List<string> columnasNuevas = new List<string>();

        private string[] MonedasList = { "MXN", "PESOS" };
        /// <summary>
        /// Project table that GetPaginas searches by upper-cased PROJECTNAME to read the PROJECTID
        /// of each project.
        /// </summary>
        DataTable projectsWithAuditaNET;
        /// <summary>
        /// Tax rows for the page last loaded by GetComprobantes. Each page load replaces the table
        /// rather than adding to it.
        /// </summary>
        private DataTable TAXAS = new DataTable();
        #region Variables
        public xANC110014()
        {
            InitializeComponent();
        }
        // Obtiene los eventos de gmaestra

        // Bussines clases
        private CLS_gMaestraSAT_BAL m_gMaestraBAL;

        // Variables del formulario
        public bool m_IsCancelledVisible { get; set; }

        GridCheckMarksSelection TempGridCheckMarkSelection;
        private DateTime? LastDateInit;
        private DateTime? LastDateEnd;
        /// <summary>
        /// Filter values from the last page computation. GetPaginas compares the new filters with
        /// these and rebuilds ListBusinesses only when at least one differs.
        /// </summary>
        private string FechaIncAnt = string.Empty;
        private string FechaFinAnt = string.Empty;
        private string OrigenAnt = string.Empty;
        private string RfcEmisorAnt = string.Empty;
        private string RfcReceptorAnt = string.Empty;
        private string FolioFiscalAnt = string.Empty;
        /// <summary>
        /// Copy of the last list after the permission filter but before cancelled vouchers are
        /// removed, so it still holds cancelled entries.
        /// </summary>
        private List<CLS_gMaestraInfo> m_gMaestraListAux;
        /// <summary>
        /// Running total of pages across all checked projects. GetPaginas resets and recounts it,
        /// and each UDATEPAG event sends it as StrValue.
        /// </summary>
        private int paginas;
        /// <summary>
        /// Part of the same GetPaginas cache key, compared with its Proyecto argument.
        /// </summary>
        private string ProyectoAnt = string.Empty;
        private string FileName = string.Empty;
        private CTRL_LoadingSplash LoadingSplash = null;
        /// <summary>
        /// Channel for every progress, result and error report. The Get methods call it without a
        /// null check, so it must be set before they run.
        /// </summary>
        private CLS_BackgroundCallBack callback;
        public bool IsSplashVisible { get; set; } = false;


        #endregion

        /// <summary>
        /// Carga los controles y datos del documento
        /// </summary>
        private void loadActualDate()
        {
            // The first editor is set to day 1 of the current month and the second to the current
            // moment.
            AnioSpinEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            MonthComboBoxEdit.DateTime = DateTime.Now;


            bEnableEvents = true;
            bEnableEvents = false;

        }

        private void reloadData()
        {
            // Raises bEnableEvents, runs the form's load handler and then the search button's
            // click, and lowers the flag only after both have run.
            bEnableEvents = true;
            xANC110010_Load(this, new EventArgs());
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;

        }

        /// <summary>
        /// Permite cambiar el disenio visual del gridview
        /// </summary>
        /// <param name="origen"></param>
        private void verifyGridLayout(string origen, string tipoComprobante)
        {
            // Layout files sit beside the executable and are written from embedded resources only
            // when missing. A file already on disk therefore takes precedence over the resource
            // and is reused on later calls.
            string BaseDir = Application.StartupPath;
            string Recibo = Path.Combine(BaseDir, "Recibo1.xml");
            string FacturaDetalle = Path.Combine(BaseDir, "Factura11.xml");

            var doc1 = new XmlDocument();

            // This overload trims origen before comparing; the one-argument overload does not.
            if (string.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
            {
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    // For receipts, both voucher types seed the same Recibo1.xml from
                    // Resources.Recibo.
                    if (!File.Exists(Recibo))
                    {
                        doc1.LoadXml(Resources.Recibo);
                        doc1.Save(Recibo);
                    }
                }
                else
                {
                    if (!File.Exists(Recibo))
                    {
                        doc1.LoadXml(Resources.Recibo);
                        doc1.Save(Recibo);
                    }
                }
                // The receipt layout is restored whatever tipoComprobante was passed.
                ImportGrid1View.RestoreLayoutFromXml(Recibo);
            }
            else
            {
                // Non-receipt origins share Factura11.xml. The tipoComprobante of the first call
                // that finds the file missing decides which resource seeds it, and later calls
                // reuse that file whatever type they pass.
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(FacturaDetalle))
                    {
                        doc1.LoadXml(Resources.FacturaEgreso);
                        doc1.Save(FacturaDetalle);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(FacturaDetalle);
                }
                else
                {
                    if (!File.Exists(FacturaDetalle))
                    {
                        doc1.LoadXml(Resources.FacturaIngreso);
                        doc1.Save(FacturaDetalle);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(FacturaDetalle);
                }

            }

        }

        /// <summary>
        /// Permite cambiar el disenio visual del gridview
        /// </summary>
        /// <param name="origen"></param>
        private void verifyGridLayout(string origen)
        {
            // origen is not trimmed here, so the match must be exact. Any origin other than the
            // three below leaves the grid unchanged.
            if (string.Equals(origen, "Recibos de Nómina".Trim()))
            {
                //Asigna el formato de los recursos
                Stream xmlStream = new MemoryStream(Encoding.UTF8.GetBytes(Resources.Recibo));
                // Moves the stream back to its start before the grid reads the layout from it.
                xmlStream.Seek(0, SeekOrigin.Begin);

                ImportGrid1View.RestoreLayoutFromStream(xmlStream);
            }
            else if (string.Equals(origen, "Clientes".Trim()))
            {
                // Clientes shows the receiver columns and hides the issuer columns; Proveedores
                // below does the opposite.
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
        /// Carga los permisos en la pantalla
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                // Intanciamos la clase de bussines
                CLS_PermissionBAL m_BAL = new CLS_PermissionBAL();
                // perms is read by index: 0 grants Clientes, 1 grants Proveedores and 2 grants
                // Recibos de Nómina.
                CLS_PERMISOS perms = m_BAL.GetUserPermissionsOverAuditaNet();

                if (perms != null)
                {
                    #region Lo de antes
                    //Cliente
                    if (perms[0])
                    {
                        // Each grant is appended as a quoted name, with a comma before every name
                        // after the first. With all three granted the label reads
                        // 'Clientes','Proveedores','Recibos de Nómina'. Text is added to whatever
                        // the label already holds.
                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                    }
                    //Proveedor
                    if (perms[1])
                    {
                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                    }
                    //Nomina
                    if (perms[2])
                    {
                        OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                    #endregion


                }

            }
            catch (Exception ex)
            {
                // A failure is shown in a message box, and the label keeps any grants added before
                // it.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Convierte un valor en literal de texto para la consulta, o null si esta vacio
        /// </summary>
        private static string SqlValue(string value)
        {
            // Null or blank input becomes the unquoted SQL literal null. Other input is wrapped in
            // single quotes with each quote doubled, so O'Neil becomes 'O''Neil'.
            return string.IsNullOrWhiteSpace(value) ? "null" : "'" + value.Replace("'", "''") + "'";
        }

        /// <summary>
        /// Loads one global page of vouchers. pagina is a page number as assigned by GetPaginas.
        /// The result goes out as a UDATEPAG event, or as NULLDATA when no business owns that page.
        /// </summary>
        private void GetComprobantes(string fechainicial, string fechafinal, string origen, string rfcemisor, string rfcreceptor, string foliofiscal, int pagina)
        {
            callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "MESSAGE",
                MssgGral = "Espere un momento",
                MssgDet = "Obteniendo el rango Selecionado..."
            });
            var list = new List<CLS_gMaestraInfo>();
            List<CLS_VerifyProyectsBAL.Business> request = new List<CLS_VerifyProyectsBAL.Business>();
            // NumPaginas is a comma list such as "4,5,". Split keeps a trailing empty entry, which
            // never equals a page number. GetPaginas numbers pages uniquely across businesses, so
            // at most one business matches.
            request = ListBusinesses.FindAll(x =>
                    x.NumPaginas.Split(',').Contains(pagina.ToString())
                );
            #region Lo anterior
            if (request.Count > 0)
            {
                string[] paginasProyecto = request[0].NumPaginas.Split(',');
                int pag = 0;
                // Converts the global page to the zero-based local page of the project. With
                // NumPaginas "4,5," and pagina 5, pag becomes 1.
                for (int i = 0; i < paginasProyecto.Length; i++)
                {
                    if (paginasProyecto[i] == pagina.ToString())
                    {
                        pag = i;
                        break;
                    }
                }
                // Called with the project's id before the queries, which run on
                // request[0].Conexion.
                CLS_Functions.ChangeConfig99Connection(Convert.ToInt32(request[0].IdProyecto));
                DataTable dt = new DataTable();
                // Called with last argument 1 and the local page, and the rows are mapped as
                // vouchers. GetPaginas calls the same procedure with page 0 and last argument 0
                // and reads only a PAGINAS column.
                dt = SqlHelper.ExecuteDatatable(
                        string.Format("EXEC [DBO].[USP_RPT_AUDITANET_GET_COMPROBANTES_AXOPAGINADO]  '{0}', '{1}',{2},{3},{4},{5},{6},{7},1",
                        fechainicial.ToString().Replace("'", "''"), fechafinal.ToString().Replace("'", "''"), SqlValue(origen), SqlValue(rfcemisor), SqlValue(rfcreceptor)
                  , SqlValue(foliofiscal), pag, NumPag), request[0].Conexion);
                TAXAS = new DataTable();
                // The tax procedure takes the same filters, local page and page size as the
                // voucher query above.
                string test = string.Format("EXEC [DBO].[USP_RPT_AUDITANET_GET_IMPUESTOSADECUADO_AXOPAGINADO]  '{0}', '{1}',{2},{3},{4},{5},{6},{7}",
                fechainicial.ToString().Replace("'", "''"), fechafinal.ToString().Replace("'", "''"), SqlValue(origen), SqlValue(rfcemisor), SqlValue(rfcreceptor)
          , SqlValue(foliofiscal), pag, NumPag);
                TAXAS = SqlHelper.ExecuteDatatable(test, request[0].Conexion);


                if (dt.Rows.Count > 0)
                {
                    foreach (DataRow dr in dt.Rows)
                    {
                        // Each row becomes a CLS_gMaestraInfo through the business layer, using
                        // the CLS_gMaestraSATFieldNames column mapping.
                        list.Add(m_gMaestraBAL.GetEntityObjects(dr, new CLS_gMaestraSATFieldNames()));
                    }
                }
                // Event payload: NUEVALISTA carries the matching businesses, GMAESTRASAT the
                // mapped vouchers, IntValue the requested page and StrValue the total page count.
                var all_data = new Dictionary<string, object>();

                all_data.Add("NUEVALISTA", request);
                all_data.Add("GMAESTRASAT", list);
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "UDATEPAG",
                    Obj = all_data,
                    IntValue = pagina,
                    StrValue = paginas.ToString()
                });
            }
            else
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "NULLDATA",
                });
            }
            #endregion
        }

        /// <summary>
        /// Builds the page table for the current filters, then opens the first page.
        /// </summary>
        private void GetPaginas(string fechainicial, string fechafinal, string origen, string rfcemisor, string rfcreceptor, string foliofiscal, string Proyecto)
        {
            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "MESSAGE",
                    MssgGral = "Espere un momento",
                    MssgDet = "Calculando Paginas..."
                });
                #region No se que es
                // Recomputes only when a filter differs from its cached value. Otherwise
                // ListBusinesses and paginas from the previous run are kept and the method goes
                // straight to Gotothepage.
                if ((!FechaIncAnt.Equals(fechainicial))
                    || (!FechaFinAnt.Equals(fechafinal))
                    || (!origen.Equals(OrigenAnt))
                    || (!RfcEmisorAnt.Equals(rfcemisor))
                    || (!rfcreceptor.Equals(RfcReceptorAnt))
                     || (!foliofiscal.Equals(FolioFiscalAnt))
                     || (!Proyecto.Equals(ProyectoAnt))
                    )
                {
                    try
                    {
                        // Resetting paginas here makes numbering restart at 1 on every rebuild.
                        paginas = 0;
                        // With no project checked, ListBusinesses is not replaced, yet the cached
                        // filter values below are still updated.
                        if (ProyectcheckedComboBoxEdit.Properties.Items.GetCheckedValues().Count > 0)
                        {
                            ListBusinesses = new List<CLS_VerifyProyectsBAL.Business>();
                            for (int i = 0; i < ProyectcheckedComboBoxEdit.Properties.Items.Count; i++)
                            {
                                // The Value of each checked item is used as the connection string
                                // and its Description as the project name.
                                if (ProyectcheckedComboBoxEdit.Properties.Items[i].CheckState == CheckState.Checked)
                                {
                                    string numpaginas = "";
                                    CLS_VerifyProyectsBAL.Business negocio = new CLS_VerifyProyectsBAL.Business();
                                    DataTable dt = new DataTable();
                                    // Page 0 and last argument 0. Only the PAGINAS column of the
                                    // first returned row is read.
                                    dt = SqlHelper.ExecuteDatatable(
                             string.Format("EXEC [DBO].[USP_RPT_AUDITANET_GET_COMPROBANTES_AXOPAGINADO]  '{0}', '{1}',{2},{3},{4},{5},0,{6},0",
                               fechainicial.ToString().Replace("'", "''"), fechafinal.ToString().Replace("'", "''"), SqlValue(origen), SqlValue(rfcemisor), SqlValue(rfcreceptor)
                         , SqlValue(foliofiscal), NumPag), ProyectcheckedComboBoxEdit.Properties.Items[i].Value.ToString());
                                    DataRow proyecto = null;
                                    if (projectsWithAuditaNET.Rows.Count > 0)
                                    {

                                        // Project names are matched upper-cased, with quotes
                                        // doubled for the DataTable filter syntax.
                                        string query = "PROJECTNAME = '" + ProyectcheckedComboBoxEdit.Properties.Items[i].Description.ToString().ToUpper().Replace("'", "''") + "'";
                                        proyecto = projectsWithAuditaNET.Select(query).FirstOrDefault();
                                    }
                                    string paginasProyecto = "";
                                    if (dt.Rows.Count > 0)
                                    {
                                        paginasProyecto = dt.Rows[0]["PAGINAS"].ToString();
                                    }

                                    // A project whose query returns no rows or an empty count is
                                    // left out. Any other project needs a matching project row to
                                    // supply PROJECTID.
                                    if (!string.IsNullOrEmpty(paginasProyecto))
                                    {
                                        negocio.Conexion = ProyectcheckedComboBoxEdit.Properties.Items[i].Value.ToString();
                                        negocio.Rfc = "";
                                        negocio.IdProyecto = proyecto["PROJECTID"].ToString();
                                        // Global numbers continue from the earlier projects.
                                        // Counts of 3 and 2 give the first project "1,2,3," and
                                        // the second "4,5,", and leave paginas at 5.
                                        for (int ii = 0; ii < Convert.ToInt32(paginasProyecto); ii++)
                                        {
                                            paginas += 1;
                                            numpaginas += paginas.ToString() + ",";
                                            negocio.RazonSocial = ProyectcheckedComboBoxEdit.Properties.Items[i].Description.ToString();
                                        }
                                        negocio.Paginas = paginasProyecto;
                                        negocio.NumPaginas = numpaginas;
                                        ListBusinesses.Add(negocio);
                                    }
                                }
                            }


                        }
                        // The cache is stored only after the rebuild finishes without an
                        // exception.
                        FechaIncAnt = fechainicial;
                        FechaFinAnt = fechafinal;
                        OrigenAnt = origen;
                        RfcEmisorAnt = rfcemisor;
                        RfcReceptorAnt = rfcreceptor;
                        FolioFiscalAnt = foliofiscal;
                        ProyectoAnt = Proyecto;
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(ex.Message);
                    }

                }
                // Opens the first page whether or not the table was rebuilt.
                Gotothepage(0, true);
                #endregion
            }
            catch (Exception ex)
            {
                // Any failure during the rebuild is reported as an ERROR event, with message and
                // stack trace, instead of leaving the method.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = string.Format("SearchData: {0}", ex.Message + Environment.NewLine + ex.StackTrace)
                });
            }
        }

        /// <summary>
        /// Muestra todos los comprobantes en el grid de trabajo
        /// </summary>    
        private void MostrarEnGrid(List<CLS_gMaestraInfo> m_gMaestraList)
        {
            var generalConfig = new CLS_GeneralConfig_BAL();

            var config = generalConfig.GetGeneralConfigInfo();

            //El metodo GetGeneralConfigInfo puede regresar nulo en caso de no existir un registro en dicha tabla
            //por lo tanto se asume que no se desea considerar los impuestos al momento de consultar y visualizar
            //los registros de comprobantes

            if (config != null && config.MostrarImpuestos)
            {
                var combobase = config.MostrarImpuestosSum;
            }

            // A null or empty list fires no event, so no FINISHED reaches the listener.
            if (m_gMaestraList != null && m_gMaestraList.Count > 0)
            {
                //Verificar los permisos antes de filtrar.
                List<string> perms = new List<string>();
                var parse = OrigenlabelControl.Text;
                // Rebuilds the granted origins from the label text, so 'Clientes','Proveedores'
                // becomes Clientes and Proveedores. An empty label yields a single empty entry.
                perms = parse.Replace("'", "").Split(',').ToList();


                // Only vouchers whose Origen exactly equals a granted name remain.
                m_gMaestraList = m_gMaestraList.FindAll(x =>
                    perms.Contains(x.Origen)
                );

                m_gMaestraListAux = new List<CLS_gMaestraInfo>(m_gMaestraList);

                // Cancelled vouchers are dropped unless m_IsCancelledVisible is set.
                if (!m_IsCancelledVisible)
                {
                    m_gMaestraList = m_gMaestraList.FindAll(x =>
                        !x.Cancelado
                    );
                }
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "MESSAGE",
                    MssgGral = "Espere un momento",
                    MssgDet = "Consultando impuestos.."
                });
                // FINISHED carries the filtered list to the listener.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED",
                    Obj = m_gMaestraList
                });
            }
        }


        public void resizeColumn()
        {

            this.ImportGrid1View.OptionsBehavior.AutoPopulateColumns = true;
            // Auto width is turned off so BestFitColumns can size each column to its content. The
            // fit runs after the data source refresh so it measures the current rows.
            this.ImportGrid1View.OptionsView.ColumnAutoWidth = false;
            this.ImportGrid2Control1.RefreshDataSource();
            this.ImportGrid1View.BestFitColumns();
        }

        /// <summary>
        /// Deshabilita las opciones del ribbon
        /// </summary>
        private void ControlsFalse()
        {
            // PaginadopanelControl is not disabled here, although ControlsEnable enables it.
            VerXMLbarButtonItem.Enabled = false;
            VerPrintFormatBarButtonItem.Enabled = false;
            DownloadXMLbarButtonItem.Enabled = false;
            DownLoadPDFbarButtonItem.Enabled = false;
            btnValidarSat.Enabled = false;
            AgrupacionBarButtonItem.Enabled = false;
            CambiarañoBarButtonItem.Enabled = false;
            CancelarbarButtonItem.Enabled = false;
            ShowCancelledbarButtonItem.Enabled = false;
            ShowInfobarButtonItem.Enabled = false;
            ExpandbarButtonItem.Enabled = false;
            ColapsebarButtonItem.Enabled = false;
            FilterbarButtonItem.Enabled = false;
            SearchbarButtonItem.Enabled = false;
            ExportExcelbarButtonItem.Enabled = false;
            PrintPreviewbarButtonItem.Enabled = false;
        }

        /// <summary>
        /// Habilita las opciones del ribbon y el panel de paginado
        /// </summary>
        private void ControlsEnable()
        {
            VerXMLbarButtonItem.Enabled = true;
            VerPrintFormatBarButtonItem.Enabled = true;
            DownloadXMLbarButtonItem.Enabled = true;
            DownLoadPDFbarButtonItem.Enabled = true;
            btnValidarSat.Enabled = true;
            AgrupacionBarButtonItem.Enabled = true;
            CambiarañoBarButtonItem.Enabled = true;
            CancelarbarButtonItem.Enabled = true;
            ShowCancelledbarButtonItem.Enabled = true;
            ShowInfobarButtonItem.Enabled = true;
            ExpandbarButtonItem.Enabled = true;
            ColapsebarButtonItem.Enabled = true;
            FilterbarButtonItem.Enabled = true;
            SearchbarButtonItem.Enabled = true;
            ExportExcelbarButtonItem.Enabled = true;
            PrintPreviewbarButtonItem.Enabled = true;
            PaginadopanelControl.Enabled = true;
        }

        internal DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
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
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        /// <summary>
        /// Clicked from code by reloadData after the load handler runs.
        /// </summary>
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup VisoresribbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem SeleccionarSINFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerXMLbarButtonItem;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraBars.BarButtonItem VerPrintFormatBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem AgrupacionBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CambiarañoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CancelarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowCancelledbarButtonItem;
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
        /// <summary>
        /// Holds the granted origins as a quoted comma list. LoadUserPermissions writes it and
        /// MostrarEnGrid parses it.
        /// </summary>
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;
        private DevExpress.XtraBars.BarButtonItem DownLoadPDFbarButtonItem;
        internal DevExpress.XtraGrid.Columns.GridColumn VersionGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FormaDePagoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn MetodoDePagoGridColumn;
        /// <summary>
        /// loadActualDate sets this editor to day 1 of the current month.
        /// </summary>
        private DevExpress.XtraEditors.DateEdit AnioSpinEdit;
        private DevExpress.XtraEditors.DateEdit MonthComboBoxEdit;
        private DevExpress.XtraGrid.Columns.GridColumn BasegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotImpTrasgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotImpRetgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ParidadgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusSatgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FhaIniSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FhaUltSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CondicionesgridColumn;
        private DevExpress.XtraBars.BarButtonItem btnValidarSat;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraEditors.LabelControl labelControl5;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.LabelControl labelControl6;
        private DevExpress.XtraEditors.TextEdit FOLIOFISCALtextEdit;
        private DevExpress.XtraEditors.TextEdit RFCRECEPTORtextEdit;
        private DevExpress.XtraEditors.TextEdit RFCEMISORtextEdit;
        /// <summary>
        /// Paging panel, enabled by ControlsEnable.
        /// </summary>
        private DevExpress.XtraEditors.PanelControl PaginadopanelControl;
        private DevExpress.XtraEditors.TextEdit textEdit1;
        private DevExpress.XtraEditors.LabelControl labelControl11;
        private DevExpress.XtraEditors.LabelControl labelControl9;
        private DevExpress.XtraEditors.LabelControl labelControl7;
        private DevExpress.XtraEditors.SimpleButton NEXTsimpleButton;
        private DevExpress.XtraEditors.SimpleButton BACKsimpleButton;
        private DevExpress.XtraEditors.LabelControl labelControl12;
        private DevExpress.XtraEditors.CheckedComboBoxEdit OrigencheckedComboBoxEdit;
        /// <summary>
        /// Its checked items drive GetPaginas: Value is the connection string and Description the
        /// project name.
        /// </summary>
        private DevExpress.XtraEditors.CheckedComboBoxEdit ProyectcheckedComboBoxEdit;
        private DevExpress.XtraEditors.LabelControl labelControl8;
    }
}
