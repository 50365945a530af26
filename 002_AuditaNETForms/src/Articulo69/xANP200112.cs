/*
 * Loads company branches from an XML config file on a worker thread, queries each branch's project
 * database for RFC records, merges the results into one table and binds it to a grid grouped by
 * division and then company. Load builds the branch table, creates the callback and splash, sets
 * the invoice-column visibility and starts LoadFormOnThread, which calls GetEmpresasAuditaNET.
 * Progress goes out as CLS_BackgroundResponseInfo events keyed by StepCustom and is handled in
 * CallBack_GralCallBack. The worker and handler share dtSucursales, dtConcentrado and the empresa
 * field. CurrentArticle and DetalladoFacturacion must be set before the form loads, because Load
 * and the worker read them.
 */
using System;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using System.Data;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System.Threading;
using System.IO;
using AuditaNET.Properties;
using static LORVAVEX.EVRERA.GLOBAL;



namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200112 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Chooses between CLS_Articulo69BAL and CLS_Articulo69B_BAL for every branch query; it
        /// defaults to Articulo69, the first enum value.
        /// </summary>
        public ArticleType CurrentArticle { get; set; }
        /// <summary>
        /// When true, the detailed query variants run and the two invoice total columns are made
        /// visible in Load; otherwise both columns stay hidden.
        /// </summary>
        public bool DetalladoFacturacion { get; set; } = false;
        /// <summary>
        /// Created in Load; the worker fires steps through it and CallBack_GralCallBack reacts to
        /// them.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash Splash;

        public enum ArticleType
        {
            Articulo69, Articulo69B
        }

        public xANP200112()
        {
            InitializeComponent();
        }

        /// <summary>
        /// One row per company/branch pair read from the XML; CreateTableSucursales replaces this
        /// instance in Load before any rows are added.
        /// </summary>
        DataTable dtSucursales = new DataTable();
        /// <summary>
        /// Accumulates every branch result through Merge and any placeholder rows; it is not reset
        /// in this class, and GetEmpresasAuditaNET returns this same instance.
        /// </summary>
        DataTable dtConcentrado = new DataTable();


        private void xANP200112_Load(object sender, EventArgs e)
        {
            ProgramMessageBarStaticItem.Caption = GLOBAL.CONFIG.ProjectName;
            // Must run before the worker starts, because GetEmpresasAuditaNET writes rows using
            // these column names.
            CreateTableSucursales();

            CallBack = new CLS_BackgroundCallBack();
            Splash = new CTRL_LoadingSplash(this);

            // Se suscribe al GralCallBack
            CallBack.GralCallBack += CallBack_GralCallBack;
            FormNameBarStaticItem.Caption = Name;

            //Mostrar Columnas si el Reporte es Detallado
            gridView1.Columns["TotalFacturasCancelado"].Visible = DetalladoFacturacion;
            gridView1.Columns["TotalFacturas"].Visible = DetalladoFacturacion;

            
            // No data is bound yet at this point; the FINISHED step expands the groups again after
            // binding.
            gridView1.ExpandAllGroups();

            // The handler is subscribed above before the thread starts, so the first SHOWLOADING
            // fired by the worker is received.
            CallBack.RunMethod(new Thread(() =>
            {
                LoadFormOnThread();
            }));
        }


        /// <summary>
        /// Written by the worker for each branch just before CargaEmpresa fires, and read by the
        /// handler to build the splash text.
        /// </summary>
        private string empresa = "";

        /// <summary>
        /// Any export error is shown in a message box instead of being propagated.
        /// </summary>
        private void barButtonItemExportar_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                CLS_Excel.ExportAndOpenExcelFile(gridControl1);
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("bbtnExportar_ItemClick: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The result comes from expanding each Empresa row of the XML into one dtSucursales row
        /// per Sucursal with the same Empresa_Id, then running one query per branch row and merging
        /// each result into dtConcentrado.
        /// </summary>
        private DataTable GetEmpresasAuditaNET()
        {
            DataSet ds;
            var dtAllInvoices = new DataTable();
            string url = string.Empty;

            try
            {                
                // The path depends on the process working directory, not on the executable's
                // folder.
                url = string.Format("{0}\\EmpresasAuditaNETConfig.xml", Environment.CurrentDirectory);

                // On first use, the embedded resource is written out so that ReadXml has a file to
                // read.
                if (!File.Exists(url))
                {
                    StreamWriter outfile = new StreamWriter(url);
                    outfile.Write(Resources.EmpresasAuditaNETConfig);
                    outfile.Close();
                }

                ds = new DataSet();
                ds.ReadXml(url);

                DataRow rw;
                // Counts the rows added for the current company. Example: Sucursal rows A(id 1),
                // B(id 2), C(id 1) for company 1: A fills the pre-made row and entro becomes 2; B
                // gets a fresh row that is dropped; C gets a fresh row, is added and entro becomes
                // 3, giving two branch rows.
                int entro = 1;

                if (ds != null && ds.Tables.Count > 0)
                {
                    if (ds.Tables.Contains("Empresa"))
                    {
                        foreach (DataRow rwEmpresa in ds.Tables["Empresa"].Rows)
                        {
                            rw = dtSucursales.NewRow();

                            if (ds.Tables["Empresa"].Columns.Contains("Descripcion"))
                            {
                                rw["Empresa"] = rwEmpresa["Descripcion"];
                            }

                            // If the Sucursal table is missing or empty, no row is added for this
                            // company, so it is never queried.
                            if (ds.Tables.Contains("Sucursal") && ds.Tables["Sucursal"].Rows.Count > 0)
                            {
                                var id = (int)rwEmpresa["Empresa_Id"];

                                foreach (DataRow rwSucursal in ds.Tables["Sucursal"].Rows)
                                {
                                    if (entro > 1)
                                    {
                                        rw = dtSucursales.NewRow();
                                        rw["Empresa"] = rwEmpresa["Descripcion"];
                                    }

                                    // Branches of other companies are skipped, and the row made
                                    // for them is discarded without being added.
                                    if ((int)rwSucursal["Empresa_Id"] == id)
                                    {
                                        if (ds.Tables["Sucursal"].Columns.Contains("Descripcion"))
                                        {
                                            rw["Sucursal"] = rwSucursal["Descripcion"];
                                        }

                                        if (ds.Tables["Sucursal"].Columns.Contains("Proyecto"))
                                        {
                                            rw["IdProyect"] = rwSucursal["Proyecto"];
                                        }
                                        if (ds.Tables["Sucursal"].Columns.Contains("Division"))
                                        {
                                            rw["Division"] = rwSucursal["Division"];
                                        }

                                        dtSucursales.Rows.Add(rw);
                                        entro++;
                                    }
                                }

                                // The reset lets the next company's first matching branch reuse
                                // the row created before its loop.
                                entro = 1;
                            }
                        }
                    }

                    #region Obtener Registros de las empresas
                    var oArticulo69BAL = new CLS_Articulo69BAL();
                    var oArticulo69B_BAL = new CLS_Articulo69B_BAL();

                    var strConn = string.Empty;

                    // Each branch row costs one license-service project lookup and one database
                    // query.
                    if (dtSucursales != null && dtSucursales.Rows.Count > 0)
                    {
                        foreach (DataRow proyect in dtSucursales.Rows)
                        {
                            empresa = proyect["Empresa"].ToString();

                            var oClient = new CLS_LicenseServiceProxy();
                            oClient.LicenseServiceActive();

                            var oProject = new CLS_ProjectInfo();
                            // This cast is outside the per-branch try, so a missing or non-integer
                            // project id aborts the whole load through the outer catch.
                            var id = (int)proyect["IdProyect"];
                            oProject = oClient.GetProject(id);

                            strConn = string.Format("Server={0};Database={1};User Id={2};Password={3};", oProject.EbookServer, oProject.EbookDatabase, oProject.EbookUser, oProject.EbookPassword);

                            // A failing branch query fires ERROR naming its company and division,
                            // and the loop continues with the next branch.
                            try
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "CargaEmpresa"
                                });

                                // Four query variants: detailed or not, times Articulo69 or
                                // Articulo69B, all taking the connection string, company and
                                // division.
                                if (DetalladoFacturacion)
                                {
                                    dtAllInvoices = (CurrentArticle == ArticleType.Articulo69) ?
                                        oArticulo69BAL.GetListaRFCSucursalesDetallado(strConn, proyect["Empresa"].ToString(), proyect["Division"].ToString()) :
                                        oArticulo69B_BAL.GetListaRFCSucursalesDetallado(strConn, proyect["Empresa"].ToString(), proyect["Division"].ToString());
                                }
                                else
                                {
                                    dtAllInvoices = (CurrentArticle == ArticleType.Articulo69) ?
                                        oArticulo69BAL.GetListaRFCSucursales(strConn, proyect["Empresa"].ToString(), proyect["Division"].ToString()) :
                                        oArticulo69B_BAL.GetListaRFCSucursales(strConn, proyect["Empresa"].ToString(), proyect["Division"].ToString());
                                }

                                // Insertamos la nueva tabla al concentrado
                                dtConcentrado.Merge(dtAllInvoices);

                                // The merge runs first, so an empty result still adds its columns;
                                // the placeholder row keeps the branch visible in the grouped
                                // grid.
                                if (dtAllInvoices == null || dtAllInvoices.Rows.Count == 0) //Insertar Registro Vacio en el Grid
                                {
                                    InsertarRegistroVacio(proyect["Empresa"].ToString(), proyect["Division"].ToString());
                                }
                            }
                            catch (Exception ex)
                            {
                                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                {
                                    StepCustom = "ERROR",
                                    StrValue = string.Format("{0} / {1}: {2}", proyect["Empresa"], proyect["Division"], ex.Message)
                                });
                            }
                        }
                    }
                    #endregion


                }
                else
                {
                    // Reached when the XML yields no tables; after the dialog the file is not read
                    // again, so the empty dtConcentrado is returned.
                    if (System.Windows.Forms.MessageBox.Show("El archivo EmpresasAuditaNETConfig.xml no tiene registros.¿Desea Configurar el archivo XML?", "Error de Lectura", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        xANP200113 frmConfigXML = new xANP200113();
                        frmConfigXML.ShowDialog();
                    }
                }               
            }
            catch (Exception ex)
            {
                // The rethrow keeps the stack trace; LoadFormOnThread turns it into an ERROR step.
                throw;
            }
            
            return dtConcentrado;
        }

        /// <summary>
        /// The column names here must match those written in GetEmpresasAuditaNET; IdProyect is
        /// read back with an int cast.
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
        /// LoadFormOnThread assigns this schema to dt, but dt is then replaced by the table from
        /// GetEmpresasAuditaNET, so the bound columns come from the merged query results.
        /// </summary>
        public DataTable CreateTableConcentrado()
        {
            DataTable dtCompleto = new DataTable();
            DataTable dataTable = new DataTable("Concentrado");

            dataTable.Columns.Add("ID", typeof(int));
            dataTable.Columns.Add("RFC", typeof(string));
            dataTable.Columns.Add("RazonSocial", typeof(string));
            dataTable.Columns.Add("Tipo", typeof(string));
            dataTable.Columns.Add("Origen", typeof(string));
            dataTable.Columns.Add("Empresa ", typeof(string));
            dataTable.Columns.Add("EstatusInvestigacion ", typeof(string));
            dataTable.Columns.Add("Usuario", typeof(string));
            dataTable.Columns.Add("FechaCambio ", typeof(DateTime));
            dataTable.Columns.Add("Division", typeof(string));

            return dataTable;
        }

        /// <summary>
        /// Only Empresa and Division get real values; ID and FechaCambio stay null. The column
        /// names resolve because Merge has already added the query result's columns to
        /// dtConcentrado.
        /// </summary>
        private void InsertarRegistroVacio(string empresa, string division)
        {
            DataRow rw = dtConcentrado.NewRow();
            rw["RFC"] = "";
            rw["RazonSocial"] = "";
            rw["Tipo"] = "";
            rw["Origen"] = "";
            rw["Empresa"] = empresa;
            rw["EstatusInvestigacion"] = "";
            rw["Usuario"] = "";
            rw["Division"] = division;

            dtConcentrado.Rows.Add(rw);
        }

        /// <summary>
        /// The events fire in this order: SHOWLOADING, one CargaEmpresa per branch (with an ERROR for
        /// a branch whose query fails), then FINISHED or ERROR.
        /// </summary>
        private void LoadFormOnThread()
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING"
                });
                DataTable dt = new DataTable();

                dt = CreateTableConcentrado();

                //Threading methods
                dt = GetEmpresasAuditaNET();

                //END Threading methods
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED",
                    TableValue = dt
                });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    StrValue = ex.Message
                });
            }
            finally
            {
                // Runs after FINISHED or ERROR, so the splash is hidden on both paths.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING",
                });
            }
        }

        /// <summary>
        /// Only FINISHED binds data; CANCELLED and SETCOMBOORIGEN are handled but never fired in
        /// this class, and unknown steps are ignored.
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
                        // The text uses the shared empresa field, which the worker sets before
                        // firing this step.
                        Splash.Show("Busqueda de Clientes-Proveedores", string.Format("Procesando {0}", empresa));
                        break;
                    case "SETCOMBOORIGEN":
                        Application.DoEvents();
                        break;
                    case "SHOWLOADING":
                        Splash.Show("Espere un momento", "Procesando...");
                        break;

                    case "FINISHED":
                        // Binding replaces any previous source; the designer groups by the first
                        // two sort columns, Division then Empresa, and group rows exist only after
                        // binding, so they are expanded here.
                        gridControl1.DataSource = e.Response.TableValue;
                        gridView1.ExpandAllGroups();
                        break;
                    case "HIDELOADING":
                        Splash.Hide();
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // Errors raised while handling a step are shown here and do not reach the code
                // that fired the event.
                MessageBox.Show(ex.Message);
            }
        }
    }
}
