/*
 * Lets the user search records by a date range and a document code, show them in a read-only grid,
 * and delete that same set. The search button formats both dates, stores them with the chosen code
 * in three fields, asks CLS_Paper_BAL for a DataTable and binds it to the grid. The delete ribbon
 * button reads those stored fields rather than the editors, so a search must run first. It acts
 * only when the grid holds at least one row and the user answers Yes.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Paper;

namespace AuditaNET.Forms.Paper
{
    public class xANP100026 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region " Controles "

        private System.ComponentModel.IContainer components;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.DateEdit FHAFINDateEdit;
        private DevExpress.XtraEditors.DateEdit FHAINIDateEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraEditors.GroupControl groupControl2;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraEditors.ComboBoxEdit TipoComboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraBars.BarButtonItem EliminarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage HerramientasribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OpcionesribbonPageGroup;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraEditors.GroupControl groupControl3;
        private DevExpress.XtraEditors.SimpleButton BuscarsimpleButton;
        private DevExpress.XtraGrid.GridControl ListagridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        /// <summary>
        /// Columns bind to the DataTable by FieldName, not by Name: CustomerRFC reads column RFC
        /// and CfdiTipodeCambio reads CfdiTipodecambio, so the searched table must use those column
        /// names.
        /// </summary>
        private DevExpress.XtraGrid.Columns.GridColumn DocumentCode;
        private DevExpress.XtraGrid.Columns.GridColumn CompanyName;
        private DevExpress.XtraGrid.Columns.GridColumn CampanyRFC;
        private DevExpress.XtraGrid.Columns.GridColumn CustomerRFC;
        private DevExpress.XtraGrid.Columns.GridColumn CustomerName;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiUUID;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiMontoTotal;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiMoneda;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiTipodeCambio;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiNumRegistroSAP;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiFechaRegistroSAP;

        #endregion

        #region " Propiedades "                

        /// <summary>
        /// Set only by the search button, as yyyy/MM/dd text or empty, and sent unchanged by the
        /// delete handler; until the first search it stays empty.
        /// </summary>
        string FechaInicio = string.Empty;

        string FechaFin = string.Empty;

        string TipoDocumento = string.Empty;

        #endregion

        #region " Constructor "

        public xANP100026()
        {
            InitializeComponent();
        }

        #endregion

        #region " Eventos "

        private void xANP100026_Load(object sender, EventArgs e)
        {
            // Both editors start on the same day, so an unchanged search sends one date as both
            // start and end.
            FHAFINDateEdit.EditValue = DateTime.Now;
            FHAINIDateEdit.EditValue = DateTime.Now;
            // Index 0 picks AR; with typing disabled, the combo text can only be one of the three
            // listed codes.
            TipoComboBoxEdit.SelectedIndex = 0;

        }       

        /// <summary>
        /// Deletes every record in the searched date range for the document type of the last search.
        /// </summary>
        private void EliminarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {            
            // RowCount reflects the table bound by the last search, so before any search, or after
            // one that found nothing, deletion is refused with the empty-list message.
            if (gridView1.RowCount > 0)
            {
                if (MessageBox.Show("Desea Eliminar la lista de Registros SAP,",
                "Eliminar", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    CLS_Paper_BAL rSAP = new CLS_Paper_BAL();
                    // The dates and the type come from the last search.
                    rSAP.EliminarSAPbyIntervalosDocumentCode(FechaInicio, FechaFin, TipoDocumento);
                    MessageBox.Show("Lista de Registros SAP Eliminados,",
                        "Eliminar", MessageBoxButtons.OK);
                    return;
                }                
            }
            else
            {
                MessageBox.Show("Lista de Registros SAP Vacios,",
                        "Eliminar", MessageBoxButtons.OK);
            }

        }

        private void BuscarsimpleButton_Click(object sender, EventArgs e)
        {
            CLS_Paper_BAL rSAP = new CLS_Paper_BAL();
            // A cleared editor yields an empty string; otherwise the date is written as a
            // four-digit year with two-digit month and day, and the slash becomes the current
            // culture's date separator.
            FechaInicio = string.IsNullOrEmpty(FHAINIDateEdit.Text) ? "" : FHAINIDateEdit.DateTime.ToString("yyyy/MM/dd");
            FechaFin = string.IsNullOrEmpty(FHAFINDateEdit.Text) ? "" : FHAFINDateEdit.DateTime.ToString("yyyy/MM/dd");
            TipoDocumento = TipoComboBoxEdit.Text;

            // This combo text is the value just stored in TipoDocumento, so the grid and a later
            // delete use the same code.
            System.Data.DataTable lista = rSAP.GetSAPbyIntervalosDocumentCode(FechaInicio, FechaFin, TipoComboBoxEdit.Text);
            ListagridControl.DataSource = lista;
        }

        #endregion

        #region " Diseño "

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// RibbonControl, ClientPanel and GeneralSmallImageCollection come from the base form; each
        /// BeginInit and SuspendLayout here is matched by EndInit and ResumeLayout at the end.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100026));
            groupControl1 = new DevExpress.XtraEditors.GroupControl();
            layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            FHAFINDateEdit = new DevExpress.XtraEditors.DateEdit();
            FHAINIDateEdit = new DevExpress.XtraEditors.DateEdit();
            layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            groupControl2 = new DevExpress.XtraEditors.GroupControl();
            layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            TipoComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            HerramientasribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            OpcionesribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            EliminarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            LargeImageCollection = new DevExpress.Utils.ImageCollection(components);
            BuscarsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            groupControl3 = new DevExpress.XtraEditors.GroupControl();
            ListagridControl = new DevExpress.XtraGrid.GridControl();
            gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            DocumentCode = new DevExpress.XtraGrid.Columns.GridColumn();
            CompanyName = new DevExpress.XtraGrid.Columns.GridColumn();
            CampanyRFC = new DevExpress.XtraGrid.Columns.GridColumn();
            CustomerRFC = new DevExpress.XtraGrid.Columns.GridColumn();
            CustomerName = new DevExpress.XtraGrid.Columns.GridColumn();
            CfdiUUID = new DevExpress.XtraGrid.Columns.GridColumn();
            CfdiMontoTotal = new DevExpress.XtraGrid.Columns.GridColumn();
            CfdiMoneda = new DevExpress.XtraGrid.Columns.GridColumn();
            CfdiTipodeCambio = new DevExpress.XtraGrid.Columns.GridColumn();
            CfdiNumRegistroSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            CfdiFechaRegistroSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)RibbonControl).BeginInit();
            ((System.ComponentModel.ISupportInitialize)ClientPanel).BeginInit();
            ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)GeneralSmallImageCollection).BeginInit();
            ((System.ComponentModel.ISupportInitialize)RepositoryItemProgressBar1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)groupControl1).BeginInit();
            groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)layoutControl1).BeginInit();
            layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)FHAFINDateEdit.Properties.VistaTimeProperties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)FHAFINDateEdit.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)FHAINIDateEdit.Properties.VistaTimeProperties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)FHAINIDateEdit.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem1).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)groupControl2).BeginInit();
            groupControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)layoutControl2).BeginInit();
            layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)TipoComboBoxEdit.Properties).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup2).BeginInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem3).BeginInit();
            ((System.ComponentModel.ISupportInitialize)LargeImageCollection).BeginInit();
            ((System.ComponentModel.ISupportInitialize)groupControl3).BeginInit();
            groupControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)ListagridControl).BeginInit();
            ((System.ComponentModel.ISupportInitialize)gridView1).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            RibbonControl.ExpandCollapseItem.Id = 0;
            RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] { EliminarbarButtonItem });
            RibbonControl.LargeImages = LargeImageCollection;
            RibbonControl.MaxItemId = 10;
            RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] { HerramientasribbonPage });
            RibbonControl.Size = new Size(948, 131);
            RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            ClientPanel.Controls.Add(groupControl3);
            ClientPanel.Controls.Add(BuscarsimpleButton);
            ClientPanel.Controls.Add(groupControl2);
            ClientPanel.Controls.Add(groupControl1);
            ClientPanel.Location = new Point(0, 131);
            ClientPanel.Size = new Size(948, 452);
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
            // groupControl1
            // 
            groupControl1.Controls.Add(layoutControl1);
            groupControl1.Location = new Point(8, 6);
            groupControl1.Name = "groupControl1";
            groupControl1.Size = new Size(604, 67);
            groupControl1.TabIndex = 0;
            groupControl1.Text = "Filtros de Fechas Registros SAP";
            // 
            // layoutControl1
            // 
            layoutControl1.Controls.Add(FHAFINDateEdit);
            layoutControl1.Controls.Add(FHAINIDateEdit);
            layoutControl1.Dock = DockStyle.Fill;
            layoutControl1.Location = new Point(2, 21);
            layoutControl1.Name = "layoutControl1";
            layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            layoutControl1.Root = layoutControlGroup1;
            layoutControl1.Size = new Size(600, 44);
            layoutControl1.TabIndex = 0;
            layoutControl1.Text = "layoutControl1";
            // 
            // FHAFINDateEdit
            // 
            FHAFINDateEdit.EditValue = null;
            FHAFINDateEdit.Location = new Point(370, 12);
            FHAFINDateEdit.MenuManager = RibbonControl;
            FHAFINDateEdit.Name = "FHAFINDateEdit";
            FHAFINDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            FHAFINDateEdit.Properties.VistaTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton()});
            FHAFINDateEdit.Size = new Size(218, 20);
            FHAFINDateEdit.StyleController = layoutControl1;
            FHAFINDateEdit.TabIndex = 1;
            // 
            // FHAINIDateEdit
            // 
            FHAINIDateEdit.EditValue = null;
            FHAINIDateEdit.Location = new Point(74, 12);
            FHAINIDateEdit.MenuManager = RibbonControl;
            FHAINIDateEdit.Name = "FHAINIDateEdit";
            FHAINIDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            FHAINIDateEdit.Properties.VistaTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton()});
            FHAINIDateEdit.Size = new Size(230, 20);
            FHAINIDateEdit.StyleController = layoutControl1;
            FHAINIDateEdit.TabIndex = 0;
            // 
            // layoutControlGroup1
            // 
            layoutControlGroup1.CustomizationFormText = "layoutControlGroup1";
            layoutControlGroup1.EnableIndentsWithoutBorders = DefaultBoolean.True;
            layoutControlGroup1.GroupBordersVisible = false;
            layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem1, layoutControlItem2 });
            layoutControlGroup1.Location = new Point(0, 0);
            layoutControlGroup1.Name = "layoutControlGroup1";
            layoutControlGroup1.Size = new Size(600, 44);
            layoutControlGroup1.Text = "layoutControlGroup1";
            layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            layoutControlItem1.Control = FHAINIDateEdit;
            layoutControlItem1.CustomizationFormText = "Fecha Inicial";
            layoutControlItem1.Location = new Point(0, 0);
            layoutControlItem1.Name = "layoutControlItem1";
            layoutControlItem1.Size = new Size(296, 24);
            layoutControlItem1.Text = "Fecha Inicial";
            layoutControlItem1.TextSize = new Size(59, 13);
            // 
            // layoutControlItem2
            // 
            layoutControlItem2.Control = FHAFINDateEdit;
            layoutControlItem2.CustomizationFormText = "Fecha Final";
            layoutControlItem2.Location = new Point(296, 0);
            layoutControlItem2.Name = "layoutControlItem2";
            layoutControlItem2.Size = new Size(284, 24);
            layoutControlItem2.Text = "Fecha Final";
            layoutControlItem2.TextSize = new Size(59, 13);
            // 
            // groupControl2
            // 
            groupControl2.Controls.Add(layoutControl2);
            groupControl2.Location = new Point(622, 6);
            groupControl2.Name = "groupControl2";
            groupControl2.Size = new Size(223, 67);
            groupControl2.TabIndex = 1;
            groupControl2.Text = "Document Code";
            // 
            // layoutControl2
            // 
            layoutControl2.Controls.Add(TipoComboBoxEdit);
            layoutControl2.Dock = DockStyle.Fill;
            layoutControl2.Location = new Point(2, 21);
            layoutControl2.Name = "layoutControl2";
            layoutControl2.OptionsView.UseDefaultDragAndDropRendering = false;
            layoutControl2.Root = layoutControlGroup2;
            layoutControl2.Size = new Size(219, 44);
            layoutControl2.TabIndex = 0;
            layoutControl2.Text = "layoutControl2";
            // 
            // TipoComboBoxEdit
            // 
            TipoComboBoxEdit.Location = new Point(91, 12);
            TipoComboBoxEdit.Name = "TipoComboBoxEdit";
            TipoComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
                new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            TipoComboBoxEdit.Properties.Items.AddRange(new object[] { "AR", "AP", "ZR" });
            TipoComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            TipoComboBoxEdit.Size = new Size(116, 20);
            TipoComboBoxEdit.StyleController = layoutControl2;
            TipoComboBoxEdit.TabIndex = 2;
            // 
            // layoutControlGroup2
            // 
            layoutControlGroup2.CustomizationFormText = "layoutControlGroup2";
            layoutControlGroup2.EnableIndentsWithoutBorders = DefaultBoolean.True;
            layoutControlGroup2.GroupBordersVisible = false;
            layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] { layoutControlItem3 });
            layoutControlGroup2.Location = new Point(0, 0);
            layoutControlGroup2.Name = "layoutControlGroup2";
            layoutControlGroup2.Size = new Size(219, 44);
            layoutControlGroup2.Text = "layoutControlGroup2";
            layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            layoutControlItem3.Control = TipoComboBoxEdit;
            layoutControlItem3.CustomizationFormText = "Document Code";
            layoutControlItem3.Location = new Point(0, 0);
            layoutControlItem3.Name = "layoutControlItem3";
            layoutControlItem3.Size = new Size(199, 24);
            layoutControlItem3.Text = "Document Code";
            layoutControlItem3.TextSize = new Size(76, 13);
            // 
            // HerramientasribbonPage
            // 
            HerramientasribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] { OpcionesribbonPageGroup });
            HerramientasribbonPage.Name = "HerramientasribbonPage";
            HerramientasribbonPage.Text = "Herramientas";
            // 
            // OpcionesribbonPageGroup
            // 
            OpcionesribbonPageGroup.ItemLinks.Add(EliminarbarButtonItem);
            OpcionesribbonPageGroup.Name = "OpcionesribbonPageGroup";
            OpcionesribbonPageGroup.Text = "Opciones";
            // 
            // EliminarbarButtonItem
            // 
            EliminarbarButtonItem.Caption = "Eliminar";
            EliminarbarButtonItem.Id = 9;
            EliminarbarButtonItem.LargeImageIndex = 4;
            EliminarbarButtonItem.Name = "EliminarbarButtonItem";
            EliminarbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            EliminarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(EliminarbarButtonItem_ItemClick);
            // 
            // LargeImageCollection
            // 
            LargeImageCollection.ImageSize = new Size(32, 32);
            LargeImageCollection.ImageStream = (DevExpress.Utils.ImageCollectionStreamer)resources.GetObject("LargeImageCollection.ImageStream");
            LargeImageCollection.Images.SetKeyName(0, "Reports-icon.png");
            LargeImageCollection.Images.SetKeyName(1, "excel.png");
            LargeImageCollection.Images.SetKeyName(2, "PDF.png");
            LargeImageCollection.Images.SetKeyName(3, "Notificar.png");
            LargeImageCollection.Images.SetKeyName(4, "mActionDeleteSelected.png");
            // 
            // BuscarsimpleButton
            // 
            BuscarsimpleButton.Location = new Point(849, 33);
            BuscarsimpleButton.Name = "BuscarsimpleButton";
            BuscarsimpleButton.Size = new Size(90, 38);
            BuscarsimpleButton.TabIndex = 2;
            BuscarsimpleButton.Text = "Buscar";
            BuscarsimpleButton.Click += new EventHandler(BuscarsimpleButton_Click);
            // 
            // groupControl3
            // 
            groupControl3.Controls.Add(ListagridControl);
            groupControl3.Location = new Point(8, 79);
            groupControl3.Name = "groupControl3";
            groupControl3.Size = new Size(931, 367);
            groupControl3.TabIndex = 3;
            groupControl3.Text = "Resultados";
            // 
            // ListagridControl
            // 
            ListagridControl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            ListagridControl.Location = new Point(4, 24);
            ListagridControl.MainView = gridView1;
            ListagridControl.Name = "ListagridControl";
            ListagridControl.Size = new Size(923, 338);
            ListagridControl.TabIndex = 1;
            ListagridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { gridView1 });
            // 
            // gridView1
            // 
            gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
                DocumentCode,
                CompanyName,
                CampanyRFC,
                CustomerRFC,
                CustomerName,
                CfdiUUID,
                CfdiMontoTotal,
                CfdiMoneda,
                CfdiTipodeCambio,
                CfdiNumRegistroSAP,
                CfdiFechaRegistroSAP});
            gridView1.GridControl = ListagridControl;
            gridView1.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
                new DevExpress.XtraGrid.GridGroupSummaryItem(SummaryItemType.Count, "DocumentCode", DocumentCode, "{0:N0}")});
            gridView1.Name = "gridView1";
            gridView1.OptionsView.ColumnAutoWidth = false;
            gridView1.OptionsView.ShowFooter = true;
            // 
            // DocumentCode
            // 
            DocumentCode.Caption = "DocumentCode";
            DocumentCode.FieldName = "DocumentCode";
            DocumentCode.Name = "DocumentCode";
            DocumentCode.OptionsColumn.AllowEdit = false;
            DocumentCode.OptionsColumn.FixedWidth = true;
            DocumentCode.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
                new DevExpress.XtraGrid.GridColumnSummaryItem(SummaryItemType.Count)});
            DocumentCode.Visible = true;
            DocumentCode.VisibleIndex = 0;
            DocumentCode.Width = 80;
            // 
            // CompanyName
            // 
            CompanyName.Caption = "CompanyName";
            CompanyName.FieldName = "CompanyName";
            CompanyName.Name = "CompanyName";
            CompanyName.OptionsColumn.AllowEdit = false;
            CompanyName.OptionsColumn.AllowMerge = DefaultBoolean.True;
            CompanyName.OptionsColumn.FixedWidth = true;
            CompanyName.Visible = true;
            CompanyName.VisibleIndex = 1;
            CompanyName.Width = 250;
            // 
            // CampanyRFC
            // 
            CampanyRFC.Caption = "CompanyRFC";
            CampanyRFC.FieldName = "CompanyRFC";
            CampanyRFC.Name = "CampanyRFC";
            CampanyRFC.OptionsColumn.AllowEdit = false;
            CampanyRFC.Visible = true;
            CampanyRFC.VisibleIndex = 2;
            CampanyRFC.Width = 78;
            // 
            // CustomerRFC
            // 
            CustomerRFC.Caption = "RFC Cliente / Proveedor";
            CustomerRFC.FieldName = "RFC";
            CustomerRFC.Name = "CustomerRFC";
            CustomerRFC.OptionsColumn.AllowEdit = false;
            CustomerRFC.Visible = true;
            CustomerRFC.VisibleIndex = 3;
            CustomerRFC.Width = 127;
            // 
            // CustomerName
            // 
            CustomerName.Caption = "Nombre Cliente / Proveedor";
            CustomerName.FieldName = "Nombre";
            CustomerName.Name = "CustomerName";
            CustomerName.OptionsColumn.AllowEdit = false;
            CustomerName.Visible = true;
            CustomerName.VisibleIndex = 4;
            CustomerName.Width = 250;
            // 
            // CfdiUUID
            // 
            CfdiUUID.Caption = "CfdiUUID";
            CfdiUUID.FieldName = "CfdiUUID";
            CfdiUUID.Name = "CfdiUUID";
            CfdiUUID.OptionsColumn.AllowEdit = false;
            CfdiUUID.Visible = true;
            CfdiUUID.VisibleIndex = 5;
            CfdiUUID.Width = 300;
            // 
            // CfdiMontoTotal
            // 
            CfdiMontoTotal.Caption = "CfdiMontoTotal";
            CfdiMontoTotal.DisplayFormat.FormatString = "C2";
            CfdiMontoTotal.DisplayFormat.FormatType = FormatType.Numeric;
            CfdiMontoTotal.FieldName = "CfdiMontoTotal";
            CfdiMontoTotal.Name = "CfdiMontoTotal";
            CfdiMontoTotal.OptionsColumn.AllowEdit = false;
            CfdiMontoTotal.Visible = true;
            CfdiMontoTotal.VisibleIndex = 6;
            CfdiMontoTotal.Width = 110;
            // 
            // CfdiMoneda
            // 
            CfdiMoneda.Caption = "CfdiMoneda";
            CfdiMoneda.FieldName = "CfdiMoneda";
            CfdiMoneda.Name = "CfdiMoneda";
            CfdiMoneda.OptionsColumn.AllowEdit = false;
            CfdiMoneda.Visible = true;
            CfdiMoneda.VisibleIndex = 7;
            CfdiMoneda.Width = 90;
            // 
            // CfdiTipodeCambio
            // 
            CfdiTipodeCambio.Caption = "CfdiTipodeCambio";
            CfdiTipodeCambio.FieldName = "CfdiTipodecambio";
            CfdiTipodeCambio.Name = "CfdiTipodeCambio";
            CfdiTipodeCambio.OptionsColumn.AllowEdit = false;
            CfdiTipodeCambio.Visible = true;
            CfdiTipodeCambio.VisibleIndex = 8;
            CfdiTipodeCambio.Width = 120;
            // 
            // CfdiNumRegistroSAP
            // 
            CfdiNumRegistroSAP.Caption = "CfdiNumRegistroSAP";
            CfdiNumRegistroSAP.FieldName = "CfdiNumRegistroSAP";
            CfdiNumRegistroSAP.Name = "CfdiNumRegistroSAP";
            CfdiNumRegistroSAP.OptionsColumn.AllowEdit = false;
            CfdiNumRegistroSAP.Visible = true;
            CfdiNumRegistroSAP.VisibleIndex = 9;
            CfdiNumRegistroSAP.Width = 120;
            // 
            // CfdiFechaRegistroSAP
            // 
            CfdiFechaRegistroSAP.Caption = "CfdiFechaRegistroSAP";
            CfdiFechaRegistroSAP.FieldName = "CfdiFechaRegistroSAP";
            CfdiFechaRegistroSAP.Name = "CfdiFechaRegistroSAP";
            CfdiFechaRegistroSAP.OptionsColumn.AllowEdit = false;
            CfdiFechaRegistroSAP.Visible = true;
            CfdiFechaRegistroSAP.VisibleIndex = 10;
            CfdiFechaRegistroSAP.Width = 120;
            // 
            // xANP100026
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(948, 614);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "xANP100026";
            this.Text = "Eliminar Regitros SAP";
            this.Load += new EventHandler(xANP100026_Load);
            ((System.ComponentModel.ISupportInitialize)RibbonControl).EndInit();
            ((System.ComponentModel.ISupportInitialize)ClientPanel).EndInit();
            ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)GeneralSmallImageCollection).EndInit();
            ((System.ComponentModel.ISupportInitialize)RepositoryItemProgressBar1).EndInit();
            ((System.ComponentModel.ISupportInitialize)groupControl1).EndInit();
            groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)layoutControl1).EndInit();
            layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)FHAFINDateEdit.Properties.VistaTimeProperties).EndInit();
            ((System.ComponentModel.ISupportInitialize)FHAFINDateEdit.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)FHAINIDateEdit.Properties.VistaTimeProperties).EndInit();
            ((System.ComponentModel.ISupportInitialize)FHAINIDateEdit.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup1).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem1).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem2).EndInit();
            ((System.ComponentModel.ISupportInitialize)groupControl2).EndInit();
            groupControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)layoutControl2).EndInit();
            layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)TipoComboBoxEdit.Properties).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlGroup2).EndInit();
            ((System.ComponentModel.ISupportInitialize)layoutControlItem3).EndInit();
            ((System.ComponentModel.ISupportInitialize)LargeImageCollection).EndInit();
            ((System.ComponentModel.ISupportInitialize)groupControl3).EndInit();
            groupControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)ListagridControl).EndInit();
            ((System.ComponentModel.ISupportInitialize)gridView1).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
