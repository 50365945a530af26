/*
 * Shows the history of requests made to the SAT web service as tiles, and lets the user switch
 * among the current project and the projects listed in a monitor configuration file. On load,
 * every listed project is recorded in a hashtable, a combo box of names and a lookup table of id,
 * RFC and company name. Collecting these swaps the global CONFIG to each monitored project in turn
 * and then back to the starting one. LoadData always reads from whatever database CONFIG points to
 * at that moment, so every reload must come after the project switch it depends on. Selecting a
 * name in the combo switches CONFIG through VerifySelectProject and reloads the tiles.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using System.IO;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC650010 : eBookGeneralRibbonForm
    {
        #region Atributos
        private int VistaSelect = 0;
        /// <summary>
        /// Stays true until Load completes, so the selection and text handlers do nothing while the
        /// lists are being filled; if Load throws before the end it stays true and those handlers
        /// remain inert.
        /// </summary>
        private Boolean LoadForm = true;
        /// <summary>
        /// Null unless the monitor file exists, in which case only the current project is listed.
        /// </summary>
        private MonitorSAT SATWSMonitor;
        /// <summary>
        /// Maps project id to the name shown in the combo box; Hashtable.Add throws on a repeated
        /// key, which is why Load checks ContainsKey before listing a monitored project.
        /// </summary>
        private Hashtable ht = new Hashtable();
        private CLS_CompaniaBAL CompanysBAL = new CLS_CompaniaBAL();
        /// <summary>
        /// One row per listed project; Columns.Add with only a name creates string columns, so
        /// IdProject holds the id as text.
        /// </summary>
        private DataTable dtLookUp = new DataTable();
        /// <summary>
        /// Set after the first failed reload on activation and cleared by the next successful one.
        /// </summary>
        private Boolean ActivatedErrorShown = false;
        #endregion

        #region Constructor
        public xANC650010()
        {
            InitializeComponent();

            FormNameBarStaticItem.Caption = Name;
        }
        #endregion

        #region Métodos personalizados
        /// <summary>
        /// Replaces the grid's data source with the requests read from the current CONFIG database,
        /// then shows the company RFC and name; if no company is found, the label keeps its
        /// previous text.
        /// </summary>
        private void LoadData()
        {
            try
            {
                CLS_Solicitud_BAL BLSolicitud = new CLS_Solicitud_BAL();
                SolicitudesgridControl.DataSource = BLSolicitud.GetEntityObjectByEstatus02(new int[0]);
                SolicitudesgridControl.RefreshDataSource();

                CLS_CompaniaBAL BLC = new CLS_CompaniaBAL();
                CLS_CompaniaInfo C = BLC.GetCompaniaInfo();
                if (C != null)
                {
                    this.RFClabelControl.Text = string.Format("Datos de la empresa:  {0} - {1}", C.Rfc, C.RazonSocial);
                }
            }
            catch (Exception ex)
            {
                // Only the message is carried over, so callers display a chained text such as
                // "xANC380010_Activated: LoadData: ...".
                throw new Exception(string.Format("LoadData: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Builds the key/value set describing one request, with both dates formatted like
        /// "2019-01-31 00:00:00"; the SAT status is derived from the internal status and added
        /// last.
        /// </summary>
        private Dictionary<string, string> GetDictionary(CLS_SolicitudInfo SolicitudInfo)
        {
            Dictionary<string, string> dictionary = new Dictionary<string, string>
            {
                { "InitialDate", SolicitudInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss") },
                { "FinalDate", SolicitudInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss") },
                { "RFCRequest", SolicitudInfo.RFCSolicitante },
                { "RFCSender", SolicitudInfo.RFCEmisor },
                { "RFCReceiver", SolicitudInfo.RFCReceptor },
                { "RequestType", SolicitudInfo.TipoSolicitud },
                { "IdRequestSAT", SolicitudInfo.IdSolicitud }
            };

            string StatusSAT = CLS_Solicitud_BAL.GetEstatusEquivalent(SolicitudInfo.EstatusAuditaNET);
            dictionary.Add("StatusSAT", StatusSAT);
            return dictionary;
        }
        /// <summary>
        /// Exact, case-sensitive match: "GREEN" gives #069c47, while "green", null or any other
        /// text gives Color.Empty.
        /// </summary>
        private Color GetLabelColor(string label)
        {
            switch (label)
            {
                case "RED": return ColorTranslator.FromHtml("#f06562");
                case "GREEN": return ColorTranslator.FromHtml("#069c47");
                case "YELLOW": return ColorTranslator.FromHtml("#e6c730");
                default: return Color.Empty;
            }
        }
        /// <summary>
        /// When the file is missing, SATWSMonitor is left as it was.
        /// </summary>
        private void LoadConfig()
        {
            if (File.Exists(Properties.Resources.MonitorConfigFileName)) { SATWSMonitor = MonitorSAT.LoadFromFile(Properties.Resources.MonitorConfigFileName); }
        }
        /// <summary>
        /// Returns true only when the id is positive, the project exists and its database answers;
        /// only then is the global CONFIG replaced. Each failure shows a message and returns false;
        /// for example, id 0 reports "No fue posible encontrar al proyecto especificado: 0" without
        /// contacting the service.
        /// </summary>
        private Boolean VerifySelectProject(int ProjectId)
        {
            if (ProjectId > 0)
            {
                CLS_LicenseServiceProxy Proxy = new CLS_LicenseServiceProxy();
                Proxy.LicenseServiceActive();
                CLS_ProjectInfo P = new CLS_ProjectInfo();
                P = Proxy.GetProject(ProjectId);
                CLS_Project BLP = new CLS_Project();
                if (P != null)
                {
                    var NewConfig = BLP.GetConnectionStringsObject(P);
                    // The connection is checked before CONFIG is replaced, so a false result
                    // leaves CONFIG pointing at the previous project.
                    Boolean VerifyConnection = LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(NewConfig.SystemConnectionString);
                    if (VerifyConnection == false) { MessageBox.Show(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId)); return false; }
                    // The derived connection fields are set on the new object after it becomes
                    // CONFIG, so the previous project's object is left untouched.
                    CONFIG = NewConfig;
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                    CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;
                    return true;
                }
                else { MessageBox.Show(string.Format("No fue posible encontrar al proyecto especificado: {0}", ProjectId)); return false; }
            }
            else { MessageBox.Show(string.Format("No fue posible encontrar al proyecto especificado: {0}", ProjectId)); return false; }
        }
        #endregion Métodos personalizados

        #region Eventos y Métodos del Formulario
        /// <summary>
        /// Lists the current project first, then each monitored project that passes verification,
        /// restores the starting project and loads the tiles; any exception is shown in a message
        /// box and stops the remaining steps.
        /// </summary>
        private void xANC380010_Load(object sender, EventArgs e)
        {
            try
            {
                // Captured before any switch because CONFIG is replaced inside the loop; a
                // non-numeric code throws here and aborts the load.
                int ProjectId = Convert.ToInt32(CONFIG.ProjectCode);
                dtLookUp.Columns.Add("IdProject");
                dtLookUp.Columns.Add("RFC");
                dtLookUp.Columns.Add("RazonSocial");
                LoadConfig();
                CLS_CompaniaInfo C = new CLS_CompaniaInfo();
                CLS_LicenseServiceProxy Proxy = new CLS_LicenseServiceProxy();
                Proxy.LicenseServiceActive();
                CLS_ProjectInfo Project = new CLS_ProjectInfo();
                // Read while CONFIG still points at the starting project, so the first lookup row
                // describes that project.
                C = CompanysBAL.GetCompaniaInfo();
                // Keys are project ids and values are configuration names; monitored projects
                // whose id is already listed are skipped below.
                ht.Add(Convert.ToInt32(CONFIG.ProjectCode), CONFIG.ProjectName);
                EmpresaListcomboBoxEdit.Properties.Items.Add(CONFIG.ProjectName);
                DataRow newRow = dtLookUp.NewRow();
                newRow["IdProject"] = CONFIG.ProjectCode;
                newRow["RFC"] = C != null ? C.Rfc : string.Empty;
                newRow["RazonSocial"] = C != null ? C.RazonSocial : string.Empty;
                dtLookUp.Rows.Add(newRow);
                AgenciaslookUpEdit.Properties.DataSource = dtLookUp;
                AgenciaslookUpEdit.Properties.DisplayMember = "RFC";
                AgenciaslookUpEdit.Properties.ValueMember = "IdProject";
                if (SATWSMonitor != null)
                {
                    CLS_CompaniaInfo C2 = CompanysBAL.GetCompaniaInfo();
                    foreach (MonitorSATProyecto S in SATWSMonitor.Proyectos)
                    {
                        if (ht.ContainsKey(S.IdProyecto)) { continue; }
                        // VerifySelectProject switches CONFIG to the monitored project so that the
                        // following GetCompaniaInfo reads that project's company; a project that
                        // fails the check is skipped.
                        if (VerifySelectProject(S.IdProyecto) == false) { continue; }
                        Project = Proxy.GetProject(S.IdProyecto);
                        CompanysBAL = new CLS_CompaniaBAL();
                        C2 = CompanysBAL.GetCompaniaInfo();
                        // A project the service cannot return is neither shown nor recorded, so it
                        // will be verified again on the next load.
                        if (Project != null)
                        {
                            newRow = dtLookUp.NewRow();
                            newRow["IdProject"] = Project.Id;
                            newRow["RFC"] = C2 != null ? C2.Rfc : string.Empty;
                            newRow["RazonSocial"] = C2 != null ? C2.RazonSocial : string.Empty;
                            dtLookUp.Rows.Add(newRow);
                            EmpresaListcomboBoxEdit.Properties.Items.Add(Project.ConfigurationName);
                            // The key is the id returned by the service, while the skip check at
                            // the top of the loop uses the id from the monitor file.
                            ht.Add(Project.Id, Project.ConfigurationName);
                        }
                    }
                    // Switches back so that LoadData reads the starting project; its result is not
                    // checked, so if this fails CONFIG stays on the last monitored project that
                    // verified.
                    VerifySelectProject(ProjectId);
                }
                // Index 0 is the starting project added first; this raises SelectedIndexChanged,
                // which does nothing yet because LoadForm is still true.
                EmpresaListcomboBoxEdit.SelectedIndex = 0;
                FormNameBarStaticItem.Caption = Name;
                // DevExpress looks the column up by field name; adding it to the sort makes tiles
                // order by request type as well.
                tileView1.Columns["TipoComprobanteSolicitud"].SortOrder = DevExpress.Data.ColumnSortOrder.Ascending;
                LoadData();
                // Cleared only after a fully successful load, enabling the selection handlers.
                LoadForm = false;
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANC380010_Load: {0}", ex.Message));
            }
        }
        private void ActualizarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                Cursor = Cursors.WaitCursor;
                // bEnableEvents blocks a second click from starting a reload while one is running.
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    LoadData();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ActualizarbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        private void ResumenButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {

        }
        private void CorreobarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {

        }
        private void CentralizadabarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {

        }
        private void RecuperarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {

        } 
        /// <summary>
        /// Activated fires whenever the form regains focus, so data reloads each time; the flag
        /// keeps a failing reload from raising a new message box on every activation, including the
        /// one caused by closing the box.
        /// </summary>
        private void xANC380010_Activated(object sender, EventArgs e)
        {
            try
            {
                LoadData();
                ActivatedErrorShown = false;
            }
            catch (Exception ex)
            {
                if (ActivatedErrorShown == false)
                {
                    ActivatedErrorShown = true;
                    MessageBox.Show(string.Format("xANC380010_Activated: {0}", ex.Message));
                }
            }
        }
        private void ExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Same reentry guard as the refresh button; the export works from the grid control
                // as currently loaded.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    Cursor = Cursors.WaitCursor;

                    CLS_Excel.ExportAndOpenExcelFile(SolicitudesgridControl);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ExcelbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
            }
        }
        /// <summary>
        /// Runs for each tile as it is drawn and paints the ColorStatus element from the row's
        /// label; rows of another type are left as designed.
        /// </summary>
        private void tileView1_ItemCustomize(object sender, DevExpress.XtraGrid.Views.Tile.TileViewItemCustomizeEventArgs e)
        {
            CLS_SolicitudInfo02 Info = tileView1.GetRow(e.RowHandle) as CLS_SolicitudInfo02;
            if (Info == null) { return; }
            e.Item["ColorStatus"].Appearance.Normal.BackColor = GetLabelColor(Info.ColorStatus);
        }
        /// <summary>
        /// Finds the project whose recorded name equals the combo text; with no match, CONFIG is
        /// unchanged and nothing reloads. If two projects share a name, every match is verified and
        /// only the last result decides the reload.
        /// </summary>
        private void EmpresaListcomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            Boolean Verify = false;
            if (LoadForm == false)
            {
                foreach (int Id in ht.Keys)
                {
                    if (EmpresaListcomboBoxEdit.Text == (string)ht[Id])
                    {
                        Verify = VerifySelectProject(Id);
                    }
                }
                if (Verify == true)
                {
                    LoadData();
                }
            }
        }
        /// <summary>
        /// A right-click flips the tile's checked state, so repeated right-clicks select and
        /// deselect it.
        /// </summary>
        private void tileView1_ItemRightClick(object sender, DevExpress.XtraGrid.Views.Tile.TileViewItemClickEventArgs e)
        {
            if (e.Item.Checked == true)
            {
                e.Item.Checked = false;
            }
            else
            {
                e.Item.Checked = true;
            }
        }
        private void AgenciaslookUpEdit_TextChanged(object sender, EventArgs e)
        {
            Boolean Verify = false;
            if (LoadForm == false)
            {
                foreach (DataRow Row in dtLookUp.Rows)
                {
                }
                if (Verify == true)
                {
                    LoadData();
                }
            }
        }
        #endregion
    }
}
