/*
 * Shows a grid of downloadable list files and saves the rows the user checks into a folder they
 * pick. On load, a background thread fetches the history table through fNCLSCalls and reports back
 * through CLS_BackgroundCall events. OnCLS_BackgroundCallBack reads each event's StepCustom tag
 * and turns it into a splash update, a message or the grid's data source. The download button
 * starts SaveFiles on another background thread, which walks the checked rows, vets each target
 * path with IsInsideFolder and fetches each link with WebClient. Both background methods fire
 * CLOSE when they finish so the splash is hidden.
 */
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Net;
using System.Threading;
using System.Windows.Forms;

public class CsvDownloadForm : eBookGeneralRibbonForm
{
    /// <summary>
    /// Created in the Load handler and shared by both background methods, so the download button
    /// relies on Load having run first; every event fired through it is handled by
    /// OnCLS_BackgroundCallBack.
    /// </summary>
    private CLS_BackgroundCallBack CLS_BackgroundCall;
    private CTRL_LoadingSplash FLoadingControl;
    private IContainer components;
    private GridControl GridControl_Page;
    private GridView GridView_Page;
    private GridColumn GridColumn_Name;
    private GridColumn GridColumn_Date;
    private GridColumn GridColumn_Link;
    private RepositoryItemHypertextLabel RepositoryItemHypertextLabel_Page;
    private BarButtonItem BarButtonItem_Download;
    private RibbonPage RibbonPage_Main;
    private RibbonPageGroup RibbonPageGroup_Main;
    private RepositoryItemHyperLinkEdit RepositoryItemHyperLinkEdit_Page;
    private System.Windows.Forms.FolderBrowserDialog FolderBrowserDialog;
    private CLS_BlackListsCalls fNCLSCalls = new CLS_BlackListsCalls();
    /// <summary>
    /// This parameterless instance is replaced in Load by one attached to GridView_Page, and
    /// SaveFiles reads the checked rows from that replacement.
    /// </summary>
    private GridCheckBoxRowSelector VGridCheckBoxRowSelector = new GridCheckBoxRowSelector();

    #region Constructor
    public CsvDownloadForm()
    {
        InitializeComponent();
    }
    #endregion

    #region BackGround Task Notify
    private void FRM_BlackLists_Load(Object sender, EventArgs e)
    {
        FormNameBarStaticItem.Caption = Name;
        // Binds the row selector to the grid so that SaveFiles can count the checked rows and read
        // them back.
        VGridCheckBoxRowSelector = new GridCheckBoxRowSelector(GridView_Page);

        this.CLS_BackgroundCall = new CLS_BackgroundCallBack();

        this.FLoadingControl = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Panel, DevExpress.Utils.HorzAlignment.Default);
        // The handler is subscribed before RunMethod starts the thread, so the first LOADING event
        // from SearchBlackLists already has a listener.
        this.CLS_BackgroundCall.GralCallBack += new EventHandler<LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponse>(this.OnCLS_BackgroundCallBack);
        this.CLS_BackgroundCall.RunMethod(new Thread(SearchBlackLists));
    }

    /// <summary>
    /// Acts on each step fired by the background methods according to its StepCustom tag; an
    /// exception while handling a step is shown as a message instead of propagating.
    /// </summary>
    private void OnCLS_BackgroundCallBack(Object sender, CLS_BackgroundResponse SResponse)
    {
        try
        {
            String VAction = SResponse.Response.StepCustom;
            switch (VAction)
            {
                case "ERROR_MESSAGE"://Error
                    MessageBox.Show(SResponse.Response.StrValue);
                    break;

                case "NOT_ITEMS_TO_DOWNLOAD":
                    MessageBox.Show("No hay contribuyentes seleccionados.");
                    break;

                case "RESULT":
                    GridControl_Page.DataSource = SResponse.Response.TableValue;
                    GridView_Page.BestFitColumns();
                    // The key matches GridColumn_Date's FieldName, so the rows show newest date
                    // first.
                    GridView_Page.Columns[LocalizedText.a(966338496)].SortOrder = DevExpress.Data.ColumnSortOrder.Descending;
                    break;

                case "LOADING"://Loading
                    this.FLoadingControl.Show(SResponse.Response.MssgGral, SResponse.Response.MssgDet);
                    break;

                case "CLOSE"://Close
                    this.FLoadingControl.Hide();
                    break;

                default:
                    // The completion tag that SaveFiles fires last lands here, since it is not one
                    // of the constant case labels.
                    if (VAction == LocalizedText.a(966338549))
                    {
                        MessageBox.Show(LocalizedText.a(966338516), LocalizedText.a(966344782), MessageBoxButtons.OK);
                    }
                    break;
            }
        }
        catch (Exception er)
        {
            MessageBox.Show(er.Message);
        }
    }
    #endregion

    #region Business Logic
    private void SearchBlackLists()
    {
        DataTable VResult = null;
        Exception VException = null;
        try
        {            
            this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADING" });
            fNCLSCalls.Timeout = -1;
            VResult = fNCLSCalls.GetCSVDownloadHistory();
            this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "RESULT", TableValue = VResult });
        }
        catch (Exception ErVException)
        {
            VException = ErVException;
            this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR_MESSAGE", StrValue = VException.Message });
        }
        finally
        {
            // Runs after success or failure, so the splash opened by LOADING is hidden either way.
            this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLOSE" });
        }
    }

    /// <summary>
    /// Runs on the background thread started by the download button. For each checked row it
    /// reports progress, builds path plus the Nombre value and skips names that resolve outside the
    /// folder. It then downloads Link into that file; a failed download is reported and the loop
    /// moves on. With 3 rows checked, the progress text counts [1] de [3], [2] de [3], [3] de [3].
    /// </summary>
    private void SaveFiles(String path)
    {
        int VSelectedCount = VGridCheckBoxRowSelector.SelectedCount;
        for (int i = 0; i < VGridCheckBoxRowSelector.SelectedCount; i++)
        {
            this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LOADING", MssgGral = "Descarga de lista negra", MssgDet = string.Format ("Descargando lista negra [{0}] de [{1}]", (i + 1), VSelectedCount)});

            String VAddress = (VGridCheckBoxRowSelector.GetSelectedRow(i) as DataRowView)["Link"].ToString();
            if (VAddress == null)
            {
                VAddress = string.Empty;
            }

            String VNameFile = (VGridCheckBoxRowSelector.GetSelectedRow(i) as DataRowView)["Nombre"].ToString();
            String VFilePath = path + @"\" + VNameFile;
            // Rejects a name such as ..\x.csv that resolves outside the chosen folder; the row is
            // reported and skipped without any download.
            if (!IsInsideFolder(path, VFilePath))
            {
                this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR_MESSAGE", StrValue = string.Format("Nombre de archivo no válido: {0}", VNameFile) });
                continue;
            }

            try
            {
                using (WebClient VWebClient = new WebClient())
                {
                    VWebClient.DownloadFile(new Uri(VAddress ?? string.Empty), VFilePath ?? string.Empty);
                }
            }
            catch (Exception ErVException)
            {
                this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR_MESSAGE", StrValue = ErVException.Message });
            }
        }

        // Clearing the checks after the loop means the next download click starts from an empty
        // selection.
        VGridCheckBoxRowSelector.ClearSelection();
        this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLOSE" });  
        // Fired after CLOSE so the completion message appears once the splash is gone.
        this.CLS_BackgroundCall.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = LocalizedText.a(966338549) });  
    }

    /// <summary>
    /// Compares fully resolved paths, ignoring case. Folder C:\out becomes base C:\out\.
    /// C:\out\a.csv passes. C:\out\..\a.csv resolves to C:\a.csv and fails. C:\out\ itself fails
    /// the length check, which rules out an empty file name.
    /// </summary>
    private static bool IsInsideFolder(String folder, String filePath)
    {
        String VBase = System.IO.Path.GetFullPath(folder);
        // The trailing separator stops a sibling such as C:\out2\a.csv from matching base C:\out.
        if (!VBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
        {
            VBase += System.IO.Path.DirectorySeparatorChar;
        }
        String VFull = System.IO.Path.GetFullPath(filePath);
        return VFull.Length > VBase.Length && VFull.StartsWith(VBase, StringComparison.OrdinalIgnoreCase);
    }
    #endregion

    #region Controls
    private void RepositoryItemHyperLinkEdit_Page_Click(Object sender, EventArgs e)
    {
    }
    
    private void BarButtonItem_Download_ItemClick(Object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
        if (this.FolderBrowserDialog.ShowDialog() == DialogResult.OK)
        {
            String VSelectedPath = this.FolderBrowserDialog.SelectedPath;
            // The path is copied into a local before the thread starts, so the worker never
            // touches the dialog.
            Thread vThread = new Thread(delegate () { this.SaveFiles(VSelectedPath); });
            this.CLS_BackgroundCall.RunMethod(vThread);
            return;
        }

        // Reached when the folder dialog is cancelled or closed without OK.
        MessageBox.Show(LocalizedText.a(966336526), LocalizedText.a(966344782), MessageBoxButtons.OK);
    }
    #endregion

    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
        ComponentResourceManager resources = new ComponentResourceManager(typeof(CsvDownloadForm));
        this.GridControl_Page = new GridControl();
        this.GridView_Page = new GridView();
        this.GridColumn_Name = new GridColumn();
        this.GridColumn_Date = new GridColumn();
        this.GridColumn_Link = new GridColumn();
        this.RepositoryItemHyperLinkEdit_Page = new RepositoryItemHyperLinkEdit();
        this.RepositoryItemHypertextLabel_Page = new RepositoryItemHypertextLabel();
        this.RibbonPage_Main = new RibbonPage();
        this.RibbonPageGroup_Main = new RibbonPageGroup();
        this.BarButtonItem_Download = new BarButtonItem();
        this.FolderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
        ((ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((ISupportInitialize)(this.GridControl_Page)).BeginInit();
        ((ISupportInitialize)(this.GridView_Page)).BeginInit();
        ((ISupportInitialize)(this.RepositoryItemHyperLinkEdit_Page)).BeginInit();
        ((ISupportInitialize)(this.RepositoryItemHypertextLabel_Page)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Items.AddRange(new BarItem[] { this.BarButtonItem_Download });
        this.RibbonControl.MaxItemId = 10;
        this.RibbonControl.Pages.AddRange(new RibbonPage[] { this.RibbonPage_Main });
        this.RibbonControl.Size = new Size(790, 130);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.GridControl_Page);
        this.ClientPanel.Location = new Point(0, 130);
        this.ClientPanel.Size = new Size(790, 438);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject(LocalizedText.a(966359491))));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, LocalizedText.a(966359469));
        this.GeneralSmallImageCollection.Images.SetKeyName(1, LocalizedText.a(966359431));
        this.GeneralSmallImageCollection.Images.SetKeyName(2, LocalizedText.a(966359445));
        this.GeneralSmallImageCollection.Images.SetKeyName(3, LocalizedText.a(966359400));
        this.GeneralSmallImageCollection.Images.SetKeyName(4, LocalizedText.a(966359417));
        // 
        // GridControl_Page
        // 
        this.GridControl_Page.Dock = DockStyle.Fill;
        this.GridControl_Page.Location = new Point(0, 0);
        this.GridControl_Page.MainView = this.GridView_Page;
        this.GridControl_Page.MenuManager = this.RibbonControl;
        this.GridControl_Page.Name = LocalizedText.a(966338429);
        this.GridControl_Page.RepositoryItems.AddRange(new RepositoryItem[] { this.RepositoryItemHypertextLabel_Page, this.RepositoryItemHyperLinkEdit_Page });
        this.GridControl_Page.Size = new Size(790, 438);
        this.GridControl_Page.TabIndex = 0;
        this.GridControl_Page.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] { this.GridView_Page });
        // 
        // GridView_Page
        // 
        this.GridView_Page.Columns.AddRange(new GridColumn[] { this.GridColumn_Name, this.GridColumn_Date, this.GridColumn_Link });
        this.GridView_Page.GridControl = this.GridControl_Page;
        this.GridView_Page.Name = LocalizedText.a(966338395);
        this.GridView_Page.OptionsView.ColumnAutoWidth = false;
        this.GridView_Page.OptionsView.ShowFooter = true;
        // 
        // GridColumn_Name
        // 
        this.GridColumn_Name.Caption = "Nombre";
        this.GridColumn_Name.FieldName = "Nombre";
        this.GridColumn_Name.Name = LocalizedText.a(966338348);
        this.GridColumn_Name.OptionsColumn.AllowEdit = false;
        this.GridColumn_Name.Summary.AddRange(new GridSummaryItem[] { new GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Nombre", LocalizedText.a(966359276)) });
        this.GridColumn_Name.Visible = true;
        this.GridColumn_Name.VisibleIndex = 0;
        // 
        // GridColumn_Date
        // 
        this.GridColumn_Date.Caption = LocalizedText.a(966338308);
        this.GridColumn_Date.DisplayFormat.FormatString = LocalizedText.a(966338335);
        this.GridColumn_Date.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
        this.GridColumn_Date.FieldName = LocalizedText.a(966338496);
        this.GridColumn_Date.Name = LocalizedText.a(966338298);
        this.GridColumn_Date.OptionsColumn.AllowEdit = false;
        this.GridColumn_Date.Visible = true;
        this.GridColumn_Date.VisibleIndex = 1;
        this.GridColumn_Date.Width = 122;
        // 
        // GridColumn_Link
        // 
        this.GridColumn_Link.AppearanceCell.Font = new Font(LocalizedText.a(966353673), 8.25F, FontStyle.Underline, GraphicsUnit.Point, ((byte)(0)));
        this.GridColumn_Link.AppearanceCell.ForeColor = Color.Blue;
        this.GridColumn_Link.AppearanceCell.Options.UseFont = true;
        this.GridColumn_Link.AppearanceCell.Options.UseForeColor = true;
        this.GridColumn_Link.Caption = "Link";
        this.GridColumn_Link.ColumnEdit = this.RepositoryItemHyperLinkEdit_Page;
        this.GridColumn_Link.FieldName = "Link";
        this.GridColumn_Link.Name = LocalizedText.a(966338260);
        this.GridColumn_Link.OptionsColumn.ReadOnly = true;
        this.GridColumn_Link.Visible = true;
        this.GridColumn_Link.VisibleIndex = 2;
        this.GridColumn_Link.Width = 413;
        // 
        // RepositoryItemHyperLinkEdit_Page
        // 
        this.RepositoryItemHyperLinkEdit_Page.AutoHeight = false;
        this.RepositoryItemHyperLinkEdit_Page.Name = LocalizedText.a(966338223);
        this.RepositoryItemHyperLinkEdit_Page.SingleClick = true;
        this.RepositoryItemHyperLinkEdit_Page.Click += new EventHandler(this.RepositoryItemHyperLinkEdit_Page_Click);
        // 
        // RepositoryItemHypertextLabel_Page
        // 
        this.RepositoryItemHypertextLabel_Page.Name = LocalizedText.a(966338188);
        // 
        // RibbonPage_Main
        // 
        this.RibbonPage_Main.Groups.AddRange(new RibbonPageGroup[] { this.RibbonPageGroup_Main });
        this.RibbonPage_Main.Name = LocalizedText.a(966360822);
        this.RibbonPage_Main.Text = LocalizedText.a(966360785);
        // 
        // RibbonPageGroup_Main
        // 
        this.RibbonPageGroup_Main.ItemLinks.Add(this.BarButtonItem_Download);
        this.RibbonPageGroup_Main.Name = LocalizedText.a(966360742);
        this.RibbonPageGroup_Main.Text = LocalizedText.a(966360704);
        // 
        // BarButtonItem_Download
        // 
        this.BarButtonItem_Download.Caption = LocalizedText.a(966344782);
        this.BarButtonItem_Download.Id = 9;
        this.BarButtonItem_Download.ImageOptions.Image = ((Image)(resources.GetObject(LocalizedText.a(966338160))));
        this.BarButtonItem_Download.ImageOptions.LargeImage = ((Image)(resources.GetObject(LocalizedText.a(966338081))));
        this.BarButtonItem_Download.Name = LocalizedText.a(966338069);
        this.BarButtonItem_Download.RibbonStyle = RibbonItemStyles.Large;
        this.BarButtonItem_Download.ItemClick += new ItemClickEventHandler(this.BarButtonItem_Download_ItemClick);
        // 
        // CsvDownloadForm
        // 
        this.AutoScaleDimensions = new SizeF(6F, 13F);
        this.AutoScaleMode = AutoScaleMode.Font;
        this.ClientSize = new Size(790, 599);
        this.Name = LocalizedText.a(966338033);
        this.Text = LocalizedText.a(966337984);
        this.Load += new EventHandler(this.FRM_BlackLists_Load);
        ((ISupportInitialize)(this.RibbonControl)).EndInit();
        ((ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((ISupportInitialize)(this.GridControl_Page)).EndInit();
        ((ISupportInitialize)(this.GridView_Page)).EndInit();
        ((ISupportInitialize)(this.RepositoryItemHyperLinkEdit_Page)).EndInit();
        ((ISupportInitialize)(this.RepositoryItemHypertextLabel_Page)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
}
