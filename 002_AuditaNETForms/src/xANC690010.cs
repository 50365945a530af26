/*
 * Edits and saves the connection settings for an external SQL Server table, along with a mapping
 * from a fixed list of payment data columns to columns of that table. On load, FillControls reads
 * the settings file and then cascades through the lists: databases come from the server, tables
 * from the chosen database, and column choices from the chosen table. It then shows the saved
 * mappings in the grid. Changing the database reloads the tables and resets the grid, and changing
 * the table reloads the column choices and resets the grid. Saving validates the inputs, rebuilds
 * the settings from the file plus the controls, and writes them back. LoadConfig and
 * LoadFieldsConfig expose the stored settings to callers.
 */
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace AuditaNET.Forms {

    using Core = LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
    using EntityObjects = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using PROCNASA = LORVAVEX.EVRERA;

    public class xANC690010 : eBookGeneralRibbonForm {

        /// <summary>
        /// Every load and save in this form goes through this one file name, so all readers see the
        /// settings last written by the save handler.
        /// </summary>
        private const string FileConfigName = "ExternalServerConfigPagos.xml";

        private const string ConfigKey = "GuardataDefaultImport";

        public class EmpresaProjectConfig {

            public string RFC { get; set; }

            public int ProjectId { get; set; }
        }

        /// <summary>
        /// Settings object read from the file. ReadControls, LoadConfig, LoadFieldsConfig and
        /// FillControls each replace it, so it holds whatever the last of these calls read.
        /// </summary>
        private EntityObjects.CLS_ExternalTable_Info ServerConfig;

        private string ExternalConnectionString;

        private IContainer components;
        private DevExpress.XtraBars.BarButtonItem SavebarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private TextEdit ServerTextEdit;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage2;
        private DevExpress.XtraGrid.GridControl FielNameGridControl;
        private GridView gridView1;
        internal GridColumn FieldNameGridColumn;
        internal GridColumn ColumnExternalGridColumn;
        private RepositoryItemComboBox ColumnExternalRepositoryItemComboBox;
        private SimpleButton VerifySimpleButton;
        private TextEdit PasswordTextEdit;
        private TextEdit UserTextEdit;
        private ComboBoxEdit DataBaseComboBoxEdit;
        private ComboBoxEdit TableNameComboBoxEdit;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedControlGroup1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem Tabla;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;

        public xANC690010() {
            InitializeComponent();
        }

        /// <summary>
        /// Save handler. bEnableEvents blocks re-entry while a save runs, and the finally block
        /// restores it, so a failed save does not leave the handler disabled.
        /// </summary>
        private void SavebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
            if (bEnableEvents) {
                bEnableEvents = false;

                Cursor = Cursors.WaitCursor;
                try {
                    // Moves focus to the ribbon so the edit control being typed in loses focus
                    // before ReadControls reads the values.
                    RibbonControl.Focus();
                    bEnableEvents = false;

                    // If validation fails, FormIsValid has already shown its message and the form
                    // stays open. Only a successful write closes the form.
                    if (FormIsValid()) {
                        SetProgramMessage("Guardando configuración...");
                        ReadControls();
                        ServerConfig.SaveToFile(FileConfigName);
                        MessageBox.Show("Configuración guardada correctamente.", "Información",
                          MessageBoxButtons.OK, MessageBoxIcon.Information);
                        Close();
                    }
                }
                catch (Exception a) {
                    MessageBox.Show(string.Format("SaveBarButtonItem_ItemClick: {0}", a.Message), "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally {
                    SetProgramMessage(string.Empty);
                    Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Checks the fields in screen order: server, user, password, database, table. The first
        /// empty one gets focus and a message, and the method returns false. Text fields treat
        /// whitespace-only as empty. For the combos, Convert.ToString turns a null EditValue into
        /// an empty string, so having no selection fails.
        /// </summary>
        private bool FormIsValid() {

            try {

                if (string.IsNullOrWhiteSpace(ServerTextEdit.Text)) {
                    ServerTextEdit.Focus();
                    MessageBox.Show("Falta definir el servidor. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }

                if (string.IsNullOrWhiteSpace(UserTextEdit.Text)) {
                    UserTextEdit.Focus();
                    MessageBox.Show("Falta definir el usuario. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }

                if (string.IsNullOrWhiteSpace(PasswordTextEdit.Text)) {
                    PasswordTextEdit.Focus();
                    MessageBox.Show("Falta definir la contraseña. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }

                if (string.IsNullOrEmpty(Convert.ToString(DataBaseComboBoxEdit.EditValue))) {
                    DataBaseComboBoxEdit.Focus();
                    MessageBox.Show("No se ha seleccionado una base de datos.", "Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }

                if(string.IsNullOrEmpty(Convert.ToString(TableNameComboBoxEdit.EditValue))) {
                    TableNameComboBoxEdit.Focus();
                    MessageBox.Show("No se ha seleccionado una tabla.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }

                return true;
            }
            catch (Exception f) {
                MessageBox.Show(f.Message, "Información",
                      MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
        }

        /// <summary>
        /// Starts from the file on disk, not from the ServerConfig field. The saved object is
        /// therefore what the file held, overwritten with the current controls.
        /// </summary>
        private void ReadControls() {
            try {

                EntityObjects.CLS_ExternalTable_InfoServerConfig serverItem = new EntityObjects.CLS_ExternalTable_InfoServerConfig();
                ServerConfig = new EntityObjects.CLS_ExternalTable_Info();

                ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName);

                // If the file holds no server entry, a new one is appended. Otherwise the first
                // entry is edited in place and any later entries are written back unchanged.
                if (ServerConfig == null || ServerConfig.ServerConfig.Count <= 0) {
                    serverItem = new EntityObjects.CLS_ExternalTable_InfoServerConfig();
                    ServerConfig.ServerConfig.Add(serverItem);
                }
                else {
                    serverItem = ServerConfig.ServerConfig[0];
                }

                // Server, user, database and table are trimmed. The password is stored exactly as
                // typed.
                serverItem.Server = ServerTextEdit.Text.Trim();
                serverItem.UserName = UserTextEdit.Text.Trim();
                serverItem.Password = PasswordTextEdit.Text;
                serverItem.DataBaseName = DataBaseComboBoxEdit.Text.Trim();
                serverItem.TableName = TableNameComboBoxEdit.Text.Trim();

                // Every existing binding set is replaced by a single set with ConfigId 1 and
                // ConfigKey "1", which is the pair FillControls searches for on load.
                if (ServerConfig != null && ServerConfig.BindingFields.Count > 0) {
                    ServerConfig.BindingFields.Clear();
                }
                EntityObjects.CLS_ExternalTable_InfoBindingFields bindingFields = new EntityObjects.CLS_ExternalTable_InfoBindingFields();
                bindingFields.ConfigId = 1;
                bindingFields.ConfigKey = "1";
                bindingFields.Field = new List<EntityObjects.CLS_ExternalTable_InfoBindingFieldsField>();

                // Each grid row is saved, mapped or not. Column 0 holds the fixed data column name
                // and column 1 the chosen external column. An unchosen cell is saved as an empty
                // string.
                foreach (DataRow item in ((DataTable)FielNameGridControl.DataSource).Rows) {
                    EntityObjects.CLS_ExternalTable_InfoBindingFieldsField field = new EntityObjects.CLS_ExternalTable_InfoBindingFieldsField();
                    field.FieldName = item[0].ToString();
                    field.BindingFieldName = item[1].ToString();
                    bindingFields.Field.Add(field);
                }
                ServerConfig.BindingFields.Add(bindingFields);


            }
            catch (Exception f) {
                // Rethrows with the method name prefixed so the caller's message box shows where
                // the failure happened.
                throw new Exception(string.Format("ReadControls: {0}", f.Message));
            }
        }

        /// <summary>
        /// Tests the typed server and credentials against the master database. The check therefore
        /// does not depend on which database is selected. Any exception is shown and becomes false.
        /// </summary>
        private bool CheckConnection() {
            try {
                return PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserTextEdit.Text,
                  PasswordTextEdit.Text, "master"));
            }
            catch (Exception d) {
                MessageBox.Show(string.Format("La repuesta del servidor fue la siguiente: {0}", d.Message), "Información",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                return false;
            }
        }

        /// <summary>
        /// Refills the database list from master using the current inputs. Clearing the items first
        /// keeps repeated calls, such as one on every Enter, from adding duplicates. An empty
        /// server skips the lookup and leaves the list as it was.
        /// </summary>
        private void GetDataBases() {
            try {

                if (!string.IsNullOrEmpty(ServerTextEdit.Text)) {
                    string connectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserTextEdit.Text, PasswordTextEdit.Text, "master");
                    DataTable databases = new Core.BusinessLayer.CLS_gMaestraSAT_BAL().GetDatabases(connectionString);

                    DataBaseComboBoxEdit.Properties.Items.Clear();
                    if (databases != null && databases.Rows.Count > 0) {
                        foreach (DataRow row in databases.Rows) {
                            // The first column of each returned row is taken as the database name.
                            DataBaseComboBoxEdit.Properties.Items.Add(row[0]);
                        }
                    }
                }
            }
            catch (Exception e) {
                throw new Exception(string.Format("GetDataBases: {0}", e.Message));
            }
        }
       
        /// <summary>
        /// Needs a selected database. If EditValue is null, the ToString call throws, and the
        /// wrapped exception goes to the caller.
        /// </summary>
        private void GetTableName() {

            try {
                string connectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text,
                   UserTextEdit.Text, PasswordTextEdit.Text, DataBaseComboBoxEdit.EditValue.ToString());

                DataTable dt = new Core.BusinessLayer.CLS_gMaestraSAT_BAL().GetTablesName(connectionString);
                TableNameComboBoxEdit.Properties.Items.Clear();

                if (dt != null && dt.Rows.Count > 0) {
                    foreach (DataRow item in dt.Rows) {
                        TableNameComboBoxEdit.Properties.Items.Add(item[0]);
                    }
                }
            }
            catch (Exception h) {
                throw new Exception(string.Format("GetDataBases: {0}", h.Message));
            }
        }

        /// <summary>
        /// Needs both a selected database and a selected table. The column names go into the one
        /// repository combo that every row's external-column cell uses as its editor.
        /// </summary>
        private void GetColumnsName() {
            try {
                string connectionString = PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text,
                  UserTextEdit.Text, PasswordTextEdit.Text, DataBaseComboBoxEdit.EditValue.ToString());

                List<string> lstColumns = new Core.BusinessLayer.CLS_gMaestraSAT_BAL().GetTableColumns(TableNameComboBoxEdit.EditValue.ToString(), connectionString);
                ColumnExternalRepositoryItemComboBox.Items.Clear();
                // Replaces the grid with fresh unmapped rows, so mappings made for the previous
                // table are discarded.
                ColumnsReset();

                if (lstColumns != null && lstColumns.Count > 0) {
                    ColumnExternalRepositoryItemComboBox.Items.Clear();
                    ColumnExternalRepositoryItemComboBox.Items.AddRange(lstColumns);
                }


                FielNameGridControl.RefreshDataSource();

            }
            catch (Exception i) {
                throw new Exception(string.Format("GetColumnsName: {0}", i.Message));
            }
        }

        /// <summary>
        /// Builds the unmapped grid: 31 fixed data columns, each paired with an empty external
        /// column. The DataTable column names "Columna" and "ColumnaExterna" must match the grid
        /// columns' FieldName values, because the grid binds by those names. Row order here sets
        /// the order ReadControls saves.
        /// </summary>
        private void ColumnsReset() {
            try {

                DataTable dt = new DataTable();
                dt.Columns.Add("Columna", typeof(string));
                dt.Columns.Add("ColumnaExterna", typeof(string));

                dt.Rows.Add("Version", "");
                dt.Rows.Add("RFCEmisor", "");
                dt.Rows.Add("Origencomprobante", "");
                dt.Rows.Add("tipoComprobante", "");
                dt.Rows.Add("IdDocumentoPago", "");
                dt.Rows.Add("SeriePago", "");
                dt.Rows.Add("FolioPago", "");
                dt.Rows.Add("UUIDPago", "");
                dt.Rows.Add("ClaveProveedor", "");
                dt.Rows.Add("RFCProveedor", "");
                dt.Rows.Add("RazonSocialProveesdor", "");
                dt.Rows.Add("FechaPago", "");
                dt.Rows.Add("Moneda", "");
                dt.Rows.Add("TipoCambio", "");
                dt.Rows.Add("MontoPago", "");
                dt.Rows.Add("FechaRegistro", "");
                dt.Rows.Add("SerieFactura", "");
                dt.Rows.Add("FolioFactura", "");
                dt.Rows.Add("UUIDFacturacion", "");
                dt.Rows.Add("FechaFacturacion", "");
                dt.Rows.Add("MonedaDR", "");
                dt.Rows.Add("TipoCambioDR", "");
                dt.Rows.Add("Parcialidad", "");
                dt.Rows.Add("ImporteFactura", "");
                dt.Rows.Add("ImportePagado", "");
                dt.Rows.Add("SaldoFactura", "");
                dt.Rows.Add("Departamento", "");
                dt.Rows.Add("ReferenciaERP", "");
                dt.Rows.Add("MetodoPago", "");
                dt.Rows.Add("Observaciones", "");
                dt.Rows.Add("Procesado", "");

                FielNameGridControl.DataSource = dt;

            }
            catch (Exception j) {
                throw new Exception(string.Format("ColumnsReset: {0}", j.Message));
            }
        }

        /// <summary>
        /// Blanks the five connection inputs. The grid and the settings object are left as they
        /// are.
        /// </summary>
        private void ClearControlls() {
            ServerTextEdit.Text = string.Empty;
            UserTextEdit.Text = string.Empty;
            PasswordTextEdit.Text = string.Empty;
            DataBaseComboBoxEdit.Text = string.Empty;
            TableNameComboBoxEdit.Text = string.Empty;
        }

        /// <summary>
        /// Reads the file and returns its first server entry, or null when there is none. It also
        /// replaces the ServerConfig field.
        /// </summary>
        public EntityObjects.CLS_ExternalTable_InfoServerConfig LoadConfig() {
            ServerConfig = new EntityObjects.CLS_ExternalTable_Info();

            ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName);
            if(ServerConfig != null && ServerConfig.ServerConfig != null && ServerConfig.ServerConfig.Count > 0) {
                return ServerConfig.ServerConfig[0];
            }

            return null;
        }
    
         /// <summary>
         /// Returns the fields of the first binding set without checking ConfigId. ReadControls
         /// writes exactly one set, so after a save this is that set. Returns null when the file
         /// has no set.
         /// </summary>
         public List<EntityObjects.CLS_ExternalTable_InfoBindingFieldsField> LoadFieldsConfig() {
            ServerConfig = new EntityObjects.CLS_ExternalTable_Info();

            ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName);
            if (ServerConfig != null && ServerConfig.BindingFields != null && ServerConfig.BindingFields.Count > 0) {
                return ServerConfig.BindingFields[0].Field;
            }

            return null;
        }

        /// <summary>
        /// The order matters because each list depends on the previous selection. Databases need
        /// the server credentials, tables need the database EditValue, and column choices need the
        /// table.
        /// </summary>
        private void FillControls() {
            try {
                ServerConfig = new EntityObjects.CLS_ExternalTable_Info();

                ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName);

                if (ServerConfig != null && ServerConfig.ServerConfig != null && ServerConfig.ServerConfig.Count > 0) {
                    ServerTextEdit.Text = ServerConfig.ServerConfig[0].Server;
                    UserTextEdit.Text = ServerConfig.ServerConfig[0].UserName;
                    PasswordTextEdit.Text = ServerConfig.ServerConfig[0].Password;
                    GetDataBases();
                    DataBaseComboBoxEdit.EditValue = ServerConfig.ServerConfig[0].DataBaseName;
                    GetTableName();
                    TableNameComboBoxEdit.Text = ServerConfig.ServerConfig[0].TableName;

                    DataTable dt = new DataTable();
                    dt.Columns.Add("Columna", typeof(string));
                    dt.Columns.Add("ColumnaExterna", typeof(string));
                    // GetColumnsName fills the column choices and installs the blank reset grid.
                    // If binding fields exist, the saved table dt then replaces that grid, so the
                    // grid shows only the saved rows. With no BindingFields list, the blank 31-row
                    // grid stays.
                    GetColumnsName();

                    if (ServerConfig.BindingFields != null) {
                        // Matches ConfigId 1 with ConfigKey "1", the pair ReadControls writes. If
                        // a set is found but has no fields, the grid is left empty.
                        EntityObjects.CLS_ExternalTable_InfoBindingFields bindingFields = ServerConfig.BindingFields.Find(delegate (EntityObjects.CLS_ExternalTable_InfoBindingFields x) {
                            return ((x.ConfigId == 1) && (x.ConfigKey == "1"));
                        });
                        if (bindingFields != null && bindingFields.Field.Count > 0) {
                            foreach (EntityObjects.CLS_ExternalTable_InfoBindingFieldsField field in bindingFields.Field) {
                                dt.Rows.Add(field.FieldName, field.BindingFieldName);
                            }
                        }
                        FielNameGridControl.DataSource = dt;
                    }
                }
            }
            catch (Exception g) {
                throw new Exception(string.Format("FillControls: {0}", g.Message));
            }
        }

        /// <summary>
        /// EditValue is null after a database change clears the table, so the early return avoids a
        /// column lookup with no table.
        /// </summary>
        private void TableNameComboBoxEdit_SelectedValueChanged_1(object sender, EventArgs e) {
            try {
                if (TableNameComboBoxEdit.EditValue == null) {
                    return;
                }
                GetColumnsName();
                
            }
            catch (Exception h) {
                throw new Exception(string.Format("TableNameComboBoxEdit_SelectedValueChanged: {0}", h.Message));
            }
        }

        /// <summary>
        /// FormIsValid also requires a database and a table, so verification passes only once both
        /// are chosen. On success the database list is reloaded with the verified credentials.
        /// </summary>
        private void VerifySimpleButton_Click(object sender, EventArgs e) {
           
            if (FormIsValid() && CheckConnection()) {
                GetDataBases();
                MessageBox.Show(string.Format("La conexión se establecio correctamente."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }          
        }
        
        /// <summary>
        /// Reloads the tables for the new database, clears the table choice, and resets the grid to
        /// unmapped rows. Clearing the table raises the table handler, which returns early on null.
        /// </summary>
        private void DataBaseComboBoxEdit_SelectedValueChanged(object sender, EventArgs e) {
            try {
                GetTableName();

                TableNameComboBoxEdit.EditValue = null;
                ColumnsReset();
            }
            catch (Exception n) {
                throw new Exception(string.Format("DataBaseComboBoxEdit_SelectedIndexChanged: {0}", n.Message));
            }
        }

        /// <summary>
        /// Fetches the database list again each time the combo gains focus, so edits to the server
        /// or credentials are reflected. Errors are shown here, not thrown, because this runs from
        /// a focus event.
        /// </summary>
        private void DataBaseComboBoxEdit_Enter(object sender, EventArgs e) {
            try {
                GetDataBases();
            }
            catch(Exception n) {
                MessageBox.Show(string.Format("DataBaseComboBoxEdit_Enter: {0}", n.Message), "Información",
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// An empty value passes. Otherwise the text must be 12 or 13 characters long and match
        /// three or four capital letters or '&amp;', six digits, and an optional three letters or
        /// digits. For example, "XAXX010101000" is 4 + 6 + 3 = 13 characters and passes.
        /// "ABC010101" matches the pattern but is 9 characters long, so it fails. On failure,
        /// Cancel keeps focus in the editor. sError is used only as a flag and is never displayed.
        /// </summary>
        private void RFCTextEdit_Validating(object sender, CancelEventArgs e) {
            TextEdit rfcTextEdit = (TextEdit)sender;
            if (string.IsNullOrEmpty(rfcTextEdit.Text)) {
                return;
            }

            string sError = string.Empty;

            if (rfcTextEdit.Text.Length != 12 && rfcTextEdit.Text.Length != 13) {
                sError = "Debe escribir un RFC válido. Ejemplo: XAXX010101000";
            }

            string sRFCRegExp = @"^[A-Z&]{3,4}(\d{6})(([A-Z0-9]){3})?$";

            if (!System.Text.RegularExpressions.Regex.Match(rfcTextEdit.Text, sRFCRegExp).Success) {
                sError = "Debe escribir un RFC válido. Ejemplo: XAXX010101000";
            }

            if (!string.IsNullOrEmpty(sError)) {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Runs the initial fill only while bStart is set. The finally block clears bStart and
        /// turns events on, so the save handler works only after this load has run, even when
        /// FillControls fails.
        /// </summary>
        private void xANC690010_Load(object sender, EventArgs e) {
            if (bStart) {
                bStart = true;
                Cursor = Cursors.WaitCursor;
                try {
                    FormNameBarStaticItem.Caption = Name;

                    FillControls();

                }
                catch (Exception o) {
                    MessageBox.Show(string.Format("xANC690010: {0}", o.Message), "Información",
                      MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }
                finally {
                    Cursor = Cursors.Default;
                    bStart = false;
                    bEnableEvents = true;
                }
            }
        }

        protected override void Dispose(bool disposing) {
            if (disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the ribbon with the Save button, the connection inputs, the Verify button and the
        /// mapping grid. It wires the Save and Verify clicks, the database SelectedValueChanged and
        /// Enter events, the table SelectedValueChanged event, and Load. The external-column grid
        /// cells are edited through ColumnExternalRepositoryItemComboBox.
        /// </summary>
        private void InitializeComponent() {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(xANC690010));
            ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            SavebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            xtraTabPage2 = new DevExpress.XtraTab.XtraTabPage();
            layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            FielNameGridControl = new DevExpress.XtraGrid.GridControl();
            gridView1 = new GridView();
            FieldNameGridColumn = new GridColumn();
            ColumnExternalGridColumn = new GridColumn();
            ColumnExternalRepositoryItemComboBox = new RepositoryItemComboBox();
            VerifySimpleButton = new SimpleButton();
            PasswordTextEdit = new TextEdit();
            UserTextEdit = new TextEdit();
            ServerTextEdit = new TextEdit();
            DataBaseComboBoxEdit = new ComboBoxEdit();
            TableNameComboBoxEdit = new ComboBoxEdit();
            Root = new DevExpress.XtraLayout.LayoutControlGroup();
            tabbedControlGroup1 = new DevExpress.XtraLayout.TabbedControlGroup();
            layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            Tabla = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            ((ISupportInitialize)RibbonControl).BeginInit();
            ((ISupportInitialize)ClientPanel).BeginInit();
            ClientPanel.SuspendLayout();
            ((ISupportInitialize)GeneralSmallImageCollection).BeginInit();
            ((ISupportInitialize)RepositoryItemProgressBar1).BeginInit();
            ((ISupportInitialize)layoutControl1).BeginInit();
            layoutControl1.SuspendLayout();
            ((ISupportInitialize)FielNameGridControl).BeginInit();
            ((ISupportInitialize)gridView1).BeginInit();
            ((ISupportInitialize)ColumnExternalRepositoryItemComboBox).BeginInit();
            ((ISupportInitialize)PasswordTextEdit.Properties).BeginInit();
            ((ISupportInitialize)UserTextEdit.Properties).BeginInit();
            ((ISupportInitialize)ServerTextEdit.Properties).BeginInit();
            ((ISupportInitialize)DataBaseComboBoxEdit.Properties).BeginInit();
            ((ISupportInitialize)TableNameComboBoxEdit.Properties).BeginInit();
            ((ISupportInitialize)Root).BeginInit();
            ((ISupportInitialize)tabbedControlGroup1).BeginInit();
            ((ISupportInitialize)layoutControlGroup1).BeginInit();
            ((ISupportInitialize)simpleSeparator1).BeginInit();
            ((ISupportInitialize)layoutControlItem1).BeginInit();
            ((ISupportInitialize)layoutControlItem2).BeginInit();
            ((ISupportInitialize)layoutControlItem3).BeginInit();
            ((ISupportInitialize)layoutControlItem4).BeginInit();
            ((ISupportInitialize)Tabla).BeginInit();
            ((ISupportInitialize)layoutControlItem6).BeginInit();
            ((ISupportInitialize)layoutControlItem7).BeginInit();
            SuspendLayout();
            // 
            // RibbonControl
            // 
            RibbonControl.ApplicationButtonImageOptions.Image = (System.Drawing.Image)resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image");
            RibbonControl.ExpandCollapseItem.Id = 0;
            RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] { SavebarButtonItem });
            RibbonControl.MaxItemId = 10;
            RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] { ribbonPage1 });
            RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            RibbonControl.SearchEditItem.EditWidth = 150;
            RibbonControl.SearchEditItem.Id = -5000;
            RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            RibbonControl.Size = new System.Drawing.Size(387, 141);
            RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            ClientPanel.Controls.Add(layoutControl1);
            ClientPanel.Location = new System.Drawing.Point(0, 141);
            ClientPanel.Size = new System.Drawing.Size(387, 396);
            // 
            // GeneralSmallImageCollection
            // 
            GeneralSmallImageCollection.ImageStream = (DevExpress.Utils.ImageCollectionStreamer)resources.GetObject("GeneralSmallImageCollection.ImageStream");
            GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // ribbonPage1
            // 
            ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] { ribbonPageGroup1 });
            ribbonPage1.Name = "ribbonPage1";
            ribbonPage1.Text = "Conexión DB";
            // 
            // ribbonPageGroup1
            // 
            ribbonPageGroup1.ItemLinks.Add(SavebarButtonItem);
            ribbonPageGroup1.Name = "ribbonPageGroup1";
            ribbonPageGroup1.Text = "General";
            // 
            // SavebarButtonItem
            // 
            SavebarButtonItem.Caption = "Guardar";
            SavebarButtonItem.Id = 9;
            SavebarButtonItem.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("SavebarButtonItem.ImageOptions.Image");
            SavebarButtonItem.ImageOptions.LargeImage = (System.Drawing.Image)resources.GetObject("SavebarButtonItem.ImageOptions.LargeImage");
            SavebarButtonItem.Name = "SavebarButtonItem";
            SavebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(SavebarButtonItem_ItemClick);
            // 
            // xtraTabPage2
            // 
            xtraTabPage2.Name = "xtraTabPage2";
            xtraTabPage2.Size = new System.Drawing.Size(98, 54);
            // 
            // layoutControl1
            // 
            layoutControl1.Controls.Add(FielNameGridControl);
            layoutControl1.Controls.Add(VerifySimpleButton);
            layoutControl1.Controls.Add(PasswordTextEdit);
            layoutControl1.Controls.Add(UserTextEdit);
            layoutControl1.Controls.Add(ServerTextEdit);
            layoutControl1.Controls.Add(DataBaseComboBoxEdit);
            layoutControl1.Controls.Add(TableNameComboBoxEdit);
            layoutControl1.Dock = DockStyle.Fill;
            layoutControl1.Location = new System.Drawing.Point(0, 0);
            layoutControl1.Name = "layoutControl1";
            layoutControl1.Root = Root;
            layoutControl1.Size = new System.Drawing.Size(387, 396);
            layoutControl1.TabIndex = 0;
            layoutControl1.Text = "layoutControl1";
            // 
            // FielNameGridControl
            // 
            FielNameGridControl.Location = new System.Drawing.Point(24, 193);
            FielNameGridControl.MainView = gridView1;
            FielNameGridControl.MenuManager = RibbonControl;
            FielNameGridControl.Name = "FielNameGridControl";
            FielNameGridControl.RepositoryItems.AddRange(new RepositoryItem[] { ColumnExternalRepositoryItemComboBox });
            FielNameGridControl.Size = new System.Drawing.Size(339, 178);
            FielNameGridControl.TabIndex = 10;
            FielNameGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { gridView1 });
            // 
            // gridView1
            // 
            gridView1.Columns.AddRange(new GridColumn[] { FieldNameGridColumn, ColumnExternalGridColumn });
            gridView1.GridControl = FielNameGridControl;
            gridView1.Name = "gridView1";
            // 
            // FieldNameGridColumn
            // 
            FieldNameGridColumn.Caption = "Columna de Datos";
            FieldNameGridColumn.FieldName = "Columna";
            FieldNameGridColumn.Name = "FieldNameGridColumn";
            FieldNameGridColumn.Visible = true;
            FieldNameGridColumn.VisibleIndex = 0;
            // 
            // ColumnExternalGridColumn
            // 
            ColumnExternalGridColumn.Caption = "Columna Tabla Externa";
            ColumnExternalGridColumn.ColumnEdit = ColumnExternalRepositoryItemComboBox;
            ColumnExternalGridColumn.FieldName = "ColumnaExterna";
            ColumnExternalGridColumn.Name = "ColumnExternalGridColumn";
            ColumnExternalGridColumn.Visible = true;
            ColumnExternalGridColumn.VisibleIndex = 1;
            // 
            // ColumnExternalRepositoryItemComboBox
            // 
            ColumnExternalRepositoryItemComboBox.AutoHeight = false;
            ColumnExternalRepositoryItemComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            ColumnExternalRepositoryItemComboBox.Name = "ColumnExternalRepositoryItemComboBox";
            // 
            // VerifySimpleButton
            // 
            VerifySimpleButton.ImageOptions.Image = (System.Drawing.Image)resources.GetObject("VerifySimpleButton.ImageOptions.Image");
            VerifySimpleButton.Location = new System.Drawing.Point(24, 167);
            VerifySimpleButton.Name = "VerifySimpleButton";
            VerifySimpleButton.Size = new System.Drawing.Size(339, 22);
            VerifySimpleButton.StyleController = layoutControl1;
            VerifySimpleButton.TabIndex = 9;
            VerifySimpleButton.Text = "Verificar Conexión";
            VerifySimpleButton.Click += new EventHandler(VerifySimpleButton_Click);
            // 
            // PasswordTextEdit
            // 
            PasswordTextEdit.Location = new System.Drawing.Point(94, 95);
            PasswordTextEdit.MenuManager = RibbonControl;
            PasswordTextEdit.Name = "PasswordTextEdit";
            PasswordTextEdit.Properties.PasswordChar = '*';
            PasswordTextEdit.Size = new System.Drawing.Size(269, 20);
            PasswordTextEdit.StyleController = layoutControl1;
            PasswordTextEdit.TabIndex = 6;
            // 
            // UserTextEdit
            // 
            UserTextEdit.Location = new System.Drawing.Point(94, 71);
            UserTextEdit.MenuManager = RibbonControl;
            UserTextEdit.Name = "UserTextEdit";
            UserTextEdit.Size = new System.Drawing.Size(269, 20);
            UserTextEdit.StyleController = layoutControl1;
            UserTextEdit.TabIndex = 5;
            // 
            // ServerTextEdit
            // 
            ServerTextEdit.Location = new System.Drawing.Point(94, 47);
            ServerTextEdit.MenuManager = RibbonControl;
            ServerTextEdit.Name = "ServerTextEdit";
            ServerTextEdit.Size = new System.Drawing.Size(269, 20);
            ServerTextEdit.StyleController = layoutControl1;
            ServerTextEdit.TabIndex = 4;
            // 
            // DataBaseComboBoxEdit
            // 
            DataBaseComboBoxEdit.Location = new System.Drawing.Point(94, 119);
            DataBaseComboBoxEdit.MenuManager = RibbonControl;
            DataBaseComboBoxEdit.Name = "DataBaseComboBoxEdit";
            DataBaseComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            DataBaseComboBoxEdit.Size = new System.Drawing.Size(269, 20);
            DataBaseComboBoxEdit.StyleController = layoutControl1;
            DataBaseComboBoxEdit.TabIndex = 7;
            DataBaseComboBoxEdit.SelectedValueChanged += new EventHandler(DataBaseComboBoxEdit_SelectedValueChanged);
            DataBaseComboBoxEdit.Enter += new EventHandler(DataBaseComboBoxEdit_Enter);
            // 
            // TableNameComboBoxEdit
            // 
            TableNameComboBoxEdit.Location = new System.Drawing.Point(94, 143);
            TableNameComboBoxEdit.MenuManager = RibbonControl;
            TableNameComboBoxEdit.Name = "TableNameComboBoxEdit";
            TableNameComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            TableNameComboBoxEdit.Size = new System.Drawing.Size(269, 20);
            TableNameComboBoxEdit.StyleController = layoutControl1;
            TableNameComboBoxEdit.TabIndex = 8;
            TableNameComboBoxEdit.SelectedValueChanged += new EventHandler(TableNameComboBoxEdit_SelectedValueChanged_1);
            // 
            // Root
            // 
            Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            Root.GroupBordersVisible = false;
            Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { tabbedControlGroup1 });
            Root.Name = "Root";
            Root.Size = new System.Drawing.Size(387, 396);
            Root.TextVisible = false;
            // 
            // tabbedControlGroup1
            // 
            tabbedControlGroup1.Location = new System.Drawing.Point(0, 0);
            tabbedControlGroup1.Name = "tabbedControlGroup1";
            tabbedControlGroup1.SelectedTabPage = layoutControlGroup1;
            tabbedControlGroup1.Size = new System.Drawing.Size(367, 376);
            tabbedControlGroup1.TabPages.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlGroup1 });
            // 
            // layoutControlGroup1
            // 
            layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
                simpleSeparator1,
                layoutControlItem1,
                layoutControlItem2,
                layoutControlItem3,
                layoutControlItem4,
                Tabla,
                layoutControlItem6,
                layoutControlItem7});
            layoutControlGroup1.Location = new System.Drawing.Point(0, 0);
            layoutControlGroup1.Name = "layoutControlGroup1";
            layoutControlGroup1.Size = new System.Drawing.Size(343, 329);
            layoutControlGroup1.Text = "Server";
            // 
            // simpleSeparator1
            // 
            simpleSeparator1.AllowHotTrack = false;
            simpleSeparator1.Location = new System.Drawing.Point(0, 328);
            simpleSeparator1.Name = "simpleSeparator1";
            simpleSeparator1.Size = new System.Drawing.Size(343, 1);
            // 
            // layoutControlItem1
            // 
            layoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            layoutControlItem1.AppearanceItemCaption.Options.UseForeColor = true;
            layoutControlItem1.Control = ServerTextEdit;
            layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            layoutControlItem1.Name = "layoutControlItem1";
            layoutControlItem1.Size = new System.Drawing.Size(343, 24);
            layoutControlItem1.Text = "Servidor:";
            layoutControlItem1.TextSize = new System.Drawing.Size(67, 13);
            // 
            // layoutControlItem2
            // 
            layoutControlItem2.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            layoutControlItem2.AppearanceItemCaption.Options.UseForeColor = true;
            layoutControlItem2.Control = UserTextEdit;
            layoutControlItem2.Location = new System.Drawing.Point(0, 24);
            layoutControlItem2.Name = "layoutControlItem2";
            layoutControlItem2.Size = new System.Drawing.Size(343, 24);
            layoutControlItem2.Text = "Usuario:";
            layoutControlItem2.TextSize = new System.Drawing.Size(67, 13);
            // 
            // layoutControlItem3
            // 
            layoutControlItem3.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            layoutControlItem3.AppearanceItemCaption.Options.UseForeColor = true;
            layoutControlItem3.Control = PasswordTextEdit;
            layoutControlItem3.Location = new System.Drawing.Point(0, 48);
            layoutControlItem3.Name = "layoutControlItem3";
            layoutControlItem3.Size = new System.Drawing.Size(343, 24);
            layoutControlItem3.Text = "Contraseña:";
            layoutControlItem3.TextSize = new System.Drawing.Size(67, 13);
            // 
            // layoutControlItem4
            // 
            layoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            layoutControlItem4.AppearanceItemCaption.Options.UseForeColor = true;
            layoutControlItem4.Control = DataBaseComboBoxEdit;
            layoutControlItem4.Location = new System.Drawing.Point(0, 72);
            layoutControlItem4.Name = "layoutControlItem4";
            layoutControlItem4.Size = new System.Drawing.Size(343, 24);
            layoutControlItem4.Text = "Base de dato:";
            layoutControlItem4.TextSize = new System.Drawing.Size(67, 13);
            // 
            // Tabla
            // 
            Tabla.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            Tabla.AppearanceItemCaption.Options.UseForeColor = true;
            Tabla.Control = TableNameComboBoxEdit;
            Tabla.Location = new System.Drawing.Point(0, 96);
            Tabla.Name = "Tabla";
            Tabla.Size = new System.Drawing.Size(343, 24);
            Tabla.TextSize = new System.Drawing.Size(67, 13);
            // 
            // layoutControlItem6
            // 
            layoutControlItem6.Control = VerifySimpleButton;
            layoutControlItem6.Location = new System.Drawing.Point(0, 120);
            layoutControlItem6.Name = "layoutControlItem6";
            layoutControlItem6.Size = new System.Drawing.Size(343, 26);
            layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem6.TextVisible = false;
            // 
            // layoutControlItem7
            // 
            layoutControlItem7.Control = FielNameGridControl;
            layoutControlItem7.Location = new System.Drawing.Point(0, 146);
            layoutControlItem7.Name = "layoutControlItem7";
            layoutControlItem7.Size = new System.Drawing.Size(343, 182);
            layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            layoutControlItem7.TextVisible = false;
            // 
            // xANC690010
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(387, 561);
            IconOptions.Icon = (System.Drawing.Icon)resources.GetObject("xANC690010.IconOptions.Icon");
            Name = "xANC690010";
            Text = "Conexión DB";
            Load += new EventHandler(xANC690010_Load);
            ((ISupportInitialize)RibbonControl).EndInit();
            ((ISupportInitialize)ClientPanel).EndInit();
            ClientPanel.ResumeLayout(false);
            ((ISupportInitialize)GeneralSmallImageCollection).EndInit();
            ((ISupportInitialize)RepositoryItemProgressBar1).EndInit();
            ((ISupportInitialize)layoutControl1).EndInit();
            layoutControl1.ResumeLayout(false);
            ((ISupportInitialize)FielNameGridControl).EndInit();
            ((ISupportInitialize)gridView1).EndInit();
            ((ISupportInitialize)ColumnExternalRepositoryItemComboBox).EndInit();
            ((ISupportInitialize)PasswordTextEdit.Properties).EndInit();
            ((ISupportInitialize)UserTextEdit.Properties).EndInit();
            ((ISupportInitialize)ServerTextEdit.Properties).EndInit();
            ((ISupportInitialize)DataBaseComboBoxEdit.Properties).EndInit();
            ((ISupportInitialize)TableNameComboBoxEdit.Properties).EndInit();
            ((ISupportInitialize)Root).EndInit();
            ((ISupportInitialize)tabbedControlGroup1).EndInit();
            ((ISupportInitialize)layoutControlGroup1).EndInit();
            ((ISupportInitialize)simpleSeparator1).EndInit();
            ((ISupportInitialize)layoutControlItem1).EndInit();
            ((ISupportInitialize)layoutControlItem2).EndInit();
            ((ISupportInitialize)layoutControlItem3).EndInit();
            ((ISupportInitialize)layoutControlItem4).EndInit();
            ((ISupportInitialize)Tabla).EndInit();
            ((ISupportInitialize)layoutControlItem6).EndInit();
            ((ISupportInitialize)layoutControlItem7).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
