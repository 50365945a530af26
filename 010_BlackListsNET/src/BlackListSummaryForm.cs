/*
 * Shows a grid of verification log totals for a set of companies chosen by the user. On load, the
 * form builds a process descriptor, creates the verification object, subscribes to its callback
 * and runs the first load. Each load asks for companies in a modal dialog and hands the chosen
 * table and the article type to the verification object. Progress and results come back only
 * through the callback, which shows or hides the splash, binds the returned table to the grid, or
 * shows messages. Refresh reruns the selection, and Export sends the grid to Excel when it has
 * rows.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Web.Services;
using System.Data;
using System.Resources;
using System.Windows.Forms;
using System.Xml.Serialization;
using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using static LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_Enums_Info;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Base;
using System.Threading;
using System.Data.SqlClient;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;

/// <summary>
///     Clase que muestra la Concentrado de... LNBL
/// </summary>
public sealed class BlackListSummaryForm : eBookGeneralRibbonForm
{
	#region Variables

	#region Variables Globales

	/// <summary>
	/// Created in the Load handler, so LoadConcentrado and the callback depend on Load having run
	/// first.
	/// </summary>
	private CLS_VerificationLNBL _oVerificationLnbl;
    /// <summary>
    /// Shown and hidden only by callback steps, never directly by the load code.
    /// </summary>
    private CTRL_LoadingSplash _oLoading;

    /// <summary>
    /// Company table returned by the selection dialog; it is replaced on every load or refresh and
    /// passed as the input of the verification run.
    /// </summary>
    private DataTable _dtResultado;
    /// <summary>
    /// Read at load and on each refresh, so it must be set before the form is shown to affect the
    /// description and the run.
    /// </summary>
    private ArticleType _Item;

	#endregion

	#endregion

    private System.ComponentModel.IContainer components;
    private DevExpress.XtraBars.BarButtonItem btnRefrescar;
    private DevExpress.XtraBars.BarButtonItem btnExport;
    private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
    private DevExpress.XtraBars.Ribbon.RibbonPageGroup rpgViewsPreview;
    private DevExpress.XtraGrid.GridControl GridViewLNBL;
    private DevExpress.XtraGrid.Views.Grid.GridView grdView_LNBL;
   
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_Concepto;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_Division;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PendientesTotal;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PendientesEnvio;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PendientesRevision;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PorRectificarTO;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PorRectificarNT;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PorRectificarPR;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_PorLiberar;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_FinalizadasTotal;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_FinalizadasCorrectas;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_FinalizadasIncorrectas;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_FinalizadasLiberadas;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_EnProceso;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_EnProcesoPendientesRectificar;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_EnProcesoPendientesRevision;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_EnProcesoRectificadas;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_ConceptosIncorrectos;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_verificacionDescripcion;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_Adicional1;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_Adicional2;
    private DevExpress.Utils.ImageCollection SmallImageCollection;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_Agrupador;
    private DevExpress.XtraGrid.Columns.GridColumn grdView_LNBL_col_Clave;

    public BlackListSummaryForm()
    {
        InitializeComponent();
    }

    public ArticleType GetArticleType()
    {
        return _Item;
    }

    public void SetArticleType(ArticleType value)
    {
        _Item = value;
    }

    /// <summary>
    /// The description is concatenated as prefix + type text + suffix. The ISAUTO, SERVER0 and FORM
    /// flags match the setters applied again before each run in LoadConcentrado.
    /// </summary>
    private CLS_LorvavexProcess_Info GetProcessInfo()
    {
        CLS_LorvavexProcess_Info oProcess = new CLS_LorvavexProcess_Info
        {
            Id = 1,
            PROCESSID = LocalizedText.GetString(966359707),
            MODULE = LocalizedText.GetString(966359616),
            NAME = LocalizedText.GetString(966353993)
        };

        // Any article type other than Emitidas takes the second text.
        string tipo = GetArticleType() == ArticleType.Emitidas
            ? LocalizedText.GetString(966353938)
            : LocalizedText.GetString(966353924);

        oProcess.DESCRIPTION = LocalizedText.GetString(966353965) + tipo + LocalizedText.GetString(966353945);
        oProcess.ISAUTO = false;
        oProcess.SERVER0 = false;
        oProcess.FORM = true;
        oProcess.SERVER0IP = LocalizedText.GetString(966359539);
        oProcess.SERVER0PORT = 3578;
        return oProcess;
    }

    private void LoadConcentrado()
    {
        // The selection table and confirmation flag are read before Dispose so that both stay
        // available after the dialog is released.
        CompanySelectionForm oSeleccion = new CompanySelectionForm();
        oSeleccion.ShowDialog();
        _dtResultado = oSeleccion.SelectionTable;
        bool seleccionConfirmada = oSeleccion.SelectionConfirmed;
        oSeleccion.Dispose();

        // If the user cancels, a message is shown and the grid keeps its current rows.
        if (!seleccionConfirmada)
        {
            MessageBox.Show(LocalizedText.GetString(966353025), LocalizedText.GetString(966353079), MessageBoxButtons.OK);
            return;
        }

        if (_dtResultado.Rows.Count > 0)
        {
            // The grid is emptied and the result table reset so that stale totals are not shown
            // while the new run reports back through the callback.
            GridViewLNBL.DataSource = null;
            _oVerificationLnbl.DT_Result_ConcentradoBitacora = new DataTable();
            _oVerificationLnbl.SetIsAuto(false);
            _oVerificationLnbl.SetWithForm(true);
            _oVerificationLnbl.SetWithServer0(false);
            // Nothing is returned here; the summary table arrives later in the callback's binding
            // step.
            _oVerificationLnbl.BitacoraConcentrdoXDivisiones(GetArticleType(), _dtResultado);
            return;
        }

        // A confirmed selection with zero rows ends here without starting a run.
        MessageBox.Show(LocalizedText.GetString(966353091), LocalizedText.GetString(966353079), MessageBoxButtons.OK);
    }

    private void BlackListSummaryForm_Load(object sender, EventArgs e)
    {
        FormNameBarStaticItem.Caption = Name;
        _oLoading = new CTRL_LoadingSplash(this);
        CLS_LorvavexProcess_Info oProcess = GetProcessInfo();
        _oVerificationLnbl = new CLS_VerificationLNBL(oProcess, string.Empty);
        // The handler is attached before LoadConcentrado so that the first run's steps are not
        // missed.
        _oVerificationLnbl.OnCallback += new CLS_VerificationLNBL.Callback(_oVerificationLnbl_OnCallback);
        LoadConcentrado();
    }

    /// <summary>
    /// The step name is compared with each localized step string in turn, and steps that match none
    /// are ignored. Exceptions are caught and shown in a message box rather than escaping to the
    /// code that raised the callback.
    /// </summary>
    private void _oVerificationLnbl_OnCallback(object sender, CLS_BackgroundResponseInfo response)
    {
        try
        {
            string step = response.StepCustom;

            if (step == LocalizedText.GetString(966360007))
            {
                // Events are disabled while the splash is up and re-enabled only in the hide step.
                bEnableEvents = false;
                _oLoading.Show(response.MssgGral, response.MssgDet);
            }
            else if (step == LocalizedText.GetString(966360021))
            {
                GridViewLNBL.DataSource = response.TableValue;
                GridViewLNBL.RefreshDataSource();
                // Column widths are fitted after binding so they reflect the new data. All groups
                // are expanded because the view groups on two columns and would otherwise open
                // collapsed.
                grdView_LNBL.BestFitColumns();
                grdView_LNBL.ExpandAllGroups();
            }
            else if (step == LocalizedText.GetString(966359972))
            {
                // The bar is set to full and then held for a second, so the complete progress is
                // visible before the modal message blocks the form.
                _oLoading.SetProgressValue(100);
                _oLoading.Refresh();
                Thread.Sleep(1000);
                MessageBox.Show(LocalizedText.GetString(966359879), LocalizedText.GetString(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else if (step == LocalizedText.GetString(966359989))
            {
                bEnableEvents = true;
                _oLoading.Hide();
            }
            else if (step == LocalizedText.GetString(966359947))
            {
                MessageBox.Show(response.MssgGral, LocalizedText.GetString(966357290), MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else if (step == LocalizedText.GetString(966359956))
            {
                MessageBox.Show(response.MssgGral, LocalizedText.GetString(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, LocalizedText.GetString(966357290), MessageBoxButtons.OK, MessageBoxIcon.Hand);
        }
    }

    private void btnExport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
        // With zero rows, a message is shown instead of creating an empty workbook.
        if (grdView_LNBL.RowCount > 0)
        {
            CLS_Excel.ExportAndOpenExcelFile(GridViewLNBL);
            return;
        }

        MessageBox.Show(LocalizedText.GetString(966353260), LocalizedText.GetString(966353234), MessageBoxButtons.OK);
    }

    private void btnRefrescar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
    {
        // Refresh repeats the whole flow, including the company dialog, rather than rerunning the
        // previous selection.
        LoadConcentrado();
    }

    protected override void Dispose(bool disposing)
    {
        // The designer container owns SmallImageCollection and is disposed only on an explicit
        // dispose, before the base form cleans up.
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BlackListSummaryForm));
        this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
        this.rpgViewsPreview = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
        this.btnRefrescar = new DevExpress.XtraBars.BarButtonItem();
        this.btnExport = new DevExpress.XtraBars.BarButtonItem();
        this.GridViewLNBL = new DevExpress.XtraGrid.GridControl();
        this.grdView_LNBL = new DevExpress.XtraGrid.Views.Grid.GridView();
        this.grdView_LNBL_col_Concepto = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_Division = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_Clave = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PendientesTotal = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PendientesEnvio = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PendientesRevision = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PorRectificarTO = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PorRectificarNT = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PorRectificarPR = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_PorLiberar = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_FinalizadasTotal = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_FinalizadasCorrectas = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_FinalizadasIncorrectas = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_FinalizadasLiberadas = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_EnProceso = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_EnProcesoPendientesRectificar = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_EnProcesoPendientesRevision = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_EnProcesoRectificadas = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_ConceptosIncorrectos = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_verificacionDescripcion = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_Adicional1 = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_Adicional2 = new DevExpress.XtraGrid.Columns.GridColumn();
        this.grdView_LNBL_col_Agrupador = new DevExpress.XtraGrid.Columns.GridColumn();
        this.SmallImageCollection = new DevExpress.Utils.ImageCollection(this.components);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.GridViewLNBL)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.grdView_LNBL)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.SmallImageCollection)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.btnRefrescar,
            this.btnExport});
        this.RibbonControl.LargeImages = this.SmallImageCollection;
        this.RibbonControl.MaxItemId = 11;
        this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
        this.RibbonControl.Size = new System.Drawing.Size(790, 130);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.GridViewLNBL);
        this.ClientPanel.Location = new System.Drawing.Point(0, 130);
        this.ClientPanel.Size = new System.Drawing.Size(790, 438);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject(LocalizedText.GetString(966359491))));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, LocalizedText.GetString(966359469));
        this.GeneralSmallImageCollection.Images.SetKeyName(1, LocalizedText.GetString(966359431));
        this.GeneralSmallImageCollection.Images.SetKeyName(2, LocalizedText.GetString(966359445));
        this.GeneralSmallImageCollection.Images.SetKeyName(3, LocalizedText.GetString(966359400));
        this.GeneralSmallImageCollection.Images.SetKeyName(4, LocalizedText.GetString(966359417));
        // 
        // ribbonPage1
        // 
        this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.rpgViewsPreview});
        this.ribbonPage1.Name = LocalizedText.GetString(966360822);
        this.ribbonPage1.Text = LocalizedText.GetString(966360785);
        // 
        // rpgViewsPreview
        // 
        this.rpgViewsPreview.ItemLinks.Add(this.btnRefrescar);
        this.rpgViewsPreview.ItemLinks.Add(this.btnExport);
        this.rpgViewsPreview.Name = LocalizedText.GetString(966355950);
        this.rpgViewsPreview.Text = LocalizedText.GetString(966360785);
        // 
        // btnRefrescar
        // 
        this.btnRefrescar.Caption = LocalizedText.GetString(966352953);
        this.btnRefrescar.Id = 9;
        this.btnRefrescar.ImageOptions.LargeImageIndex = 0;
        this.btnRefrescar.Name = LocalizedText.GetString(966355916);
        this.btnRefrescar.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.btnRefrescar.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnRefrescar_ItemClick);
        // 
        // btnExport
        // 
        this.btnExport.Caption = LocalizedText.GetString(966353234);
        this.btnExport.Id = 10;
        this.btnExport.ImageOptions.LargeImageIndex = 2;
        this.btnExport.Name = LocalizedText.GetString(966355886);
        this.btnExport.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.All;
        this.btnExport.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btnExport_ItemClick);
        // 
        // GridViewLNBL
        // 
        this.GridViewLNBL.Dock = System.Windows.Forms.DockStyle.Fill;
        this.GridViewLNBL.Location = new System.Drawing.Point(0, 0);
        this.GridViewLNBL.MainView = this.grdView_LNBL;
        this.GridViewLNBL.MenuManager = this.RibbonControl;
        this.GridViewLNBL.Name = LocalizedText.GetString(966355850);
        this.GridViewLNBL.Size = new System.Drawing.Size(790, 438);
        this.GridViewLNBL.TabIndex = 0;
        this.GridViewLNBL.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.grdView_LNBL});
        // 
        // grdView_LNBL
        // 
        this.grdView_LNBL.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.grdView_LNBL_col_Concepto,
            this.grdView_LNBL_col_Division,
            this.grdView_LNBL_col_Clave,
            this.grdView_LNBL_col_PendientesTotal,
            this.grdView_LNBL_col_PendientesEnvio,
            this.grdView_LNBL_col_PendientesRevision,
            this.grdView_LNBL_col_PorRectificarTO,
            this.grdView_LNBL_col_PorRectificarNT,
            this.grdView_LNBL_col_PorRectificarPR,
            this.grdView_LNBL_col_PorLiberar,
            this.grdView_LNBL_col_FinalizadasTotal,
            this.grdView_LNBL_col_FinalizadasCorrectas,
            this.grdView_LNBL_col_FinalizadasIncorrectas,
            this.grdView_LNBL_col_FinalizadasLiberadas,
            this.grdView_LNBL_col_EnProceso,
            this.grdView_LNBL_col_EnProcesoPendientesRectificar,
            this.grdView_LNBL_col_EnProcesoPendientesRevision,
            this.grdView_LNBL_col_EnProcesoRectificadas,
            this.grdView_LNBL_col_ConceptosIncorrectos,
            this.grdView_LNBL_col_verificacionDescripcion,
            this.grdView_LNBL_col_Adicional1,
            this.grdView_LNBL_col_Adicional2,
            this.grdView_LNBL_col_Agrupador});
        this.grdView_LNBL.GridControl = this.GridViewLNBL;
        this.grdView_LNBL.GroupCount = 2;
        this.grdView_LNBL.Name = LocalizedText.GetString(966355808);
        this.grdView_LNBL.OptionsPrint.AutoWidth = false;
        this.grdView_LNBL.OptionsView.ColumnAutoWidth = false;
        this.grdView_LNBL.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.grdView_LNBL_col_Agrupador, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.grdView_LNBL_col_PendientesRevision, DevExpress.Data.ColumnSortOrder.Ascending)});
        // 
        // grdView_LNBL_col_Concepto
        // 
        this.grdView_LNBL_col_Concepto.Caption = LocalizedText.GetString(966355833);
        this.grdView_LNBL_col_Concepto.FieldName = LocalizedText.GetString(966355833);
        this.grdView_LNBL_col_Concepto.Name = LocalizedText.GetString(966355787);
        this.grdView_LNBL_col_Concepto.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_Concepto.Visible = true;
        this.grdView_LNBL_col_Concepto.VisibleIndex = 0;
        // 
        // grdView_LNBL_col_Division
        // 
        this.grdView_LNBL_col_Division.Caption = LocalizedText.GetString(966355747);
        this.grdView_LNBL_col_Division.FieldName = LocalizedText.GetString(966355758);
        this.grdView_LNBL_col_Division.Name = LocalizedText.GetString(966355769);
        this.grdView_LNBL_col_Division.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_Division.Visible = true;
        this.grdView_LNBL_col_Division.VisibleIndex = 1;
        // 
        // grdView_LNBL_col_Clave
        // 
        this.grdView_LNBL_col_Clave.Caption = LocalizedText.GetString(966355730);
        this.grdView_LNBL_col_Clave.FieldName = LocalizedText.GetString(966355730);
        this.grdView_LNBL_col_Clave.Name = LocalizedText.GetString(966355683);
        this.grdView_LNBL_col_Clave.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_Clave.Visible = true;
        this.grdView_LNBL_col_Clave.VisibleIndex = 2;
        // 
        // grdView_LNBL_col_PendientesTotal
        // 
        this.grdView_LNBL_col_PendientesTotal.Caption = LocalizedText.GetString(966355706);
        this.grdView_LNBL_col_PendientesTotal.FieldName = LocalizedText.GetString(966355652);
        this.grdView_LNBL_col_PendientesTotal.Name = LocalizedText.GetString(966355670);
        this.grdView_LNBL_col_PendientesTotal.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PendientesTotal.Visible = true;
        this.grdView_LNBL_col_PendientesTotal.VisibleIndex = 3;
        // 
        // grdView_LNBL_col_PendientesEnvio
        // 
        this.grdView_LNBL_col_PendientesEnvio.Caption = LocalizedText.GetString(966355630);
        this.grdView_LNBL_col_PendientesEnvio.FieldName = LocalizedText.GetString(966355589);
        this.grdView_LNBL_col_PendientesEnvio.Name = LocalizedText.GetString(966355613);
        this.grdView_LNBL_col_PendientesEnvio.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PendientesEnvio.Visible = true;
        this.grdView_LNBL_col_PendientesEnvio.VisibleIndex = 4;
        // 
        // grdView_LNBL_col_PendientesRevision
        // 
        this.grdView_LNBL_col_PendientesRevision.Caption = LocalizedText.GetString(966353423);
        this.grdView_LNBL_col_PendientesRevision.FieldName = LocalizedText.GetString(966353423);
        this.grdView_LNBL_col_PendientesRevision.Name = LocalizedText.GetString(966355523);
        this.grdView_LNBL_col_PendientesRevision.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PendientesRevision.Visible = true;
        this.grdView_LNBL_col_PendientesRevision.VisibleIndex = 5;
        // 
        // grdView_LNBL_col_PorRectificarTO
        // 
        this.grdView_LNBL_col_PorRectificarTO.Caption = LocalizedText.GetString(966355547);
        this.grdView_LNBL_col_PorRectificarTO.FieldName = LocalizedText.GetString(966355506);
        this.grdView_LNBL_col_PorRectificarTO.Name = LocalizedText.GetString(966355460);
        this.grdView_LNBL_col_PorRectificarTO.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PorRectificarTO.Visible = true;
        this.grdView_LNBL_col_PorRectificarTO.VisibleIndex = 19;
        // 
        // grdView_LNBL_col_PorRectificarNT
        // 
        this.grdView_LNBL_col_PorRectificarNT.Caption = LocalizedText.GetString(966355434);
        this.grdView_LNBL_col_PorRectificarNT.FieldName = LocalizedText.GetString(966355399);
        this.grdView_LNBL_col_PorRectificarNT.Name = LocalizedText.GetString(966355421);
        this.grdView_LNBL_col_PorRectificarNT.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PorRectificarNT.Visible = true;
        this.grdView_LNBL_col_PorRectificarNT.VisibleIndex = 20;
        // 
        // grdView_LNBL_col_PorRectificarPR
        // 
        this.grdView_LNBL_col_PorRectificarPR.Caption = LocalizedText.GetString(966355329);
        this.grdView_LNBL_col_PorRectificarPR.FieldName = LocalizedText.GetString(966355299);
        this.grdView_LNBL_col_PorRectificarPR.Name = LocalizedText.GetString(966355326);
        this.grdView_LNBL_col_PorRectificarPR.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PorRectificarPR.Visible = true;
        this.grdView_LNBL_col_PorRectificarPR.VisibleIndex = 5;
        // 
        // grdView_LNBL_col_PorLiberar
        // 
        this.grdView_LNBL_col_PorLiberar.Caption = LocalizedText.GetString(966355234);
        this.grdView_LNBL_col_PorLiberar.FieldName = LocalizedText.GetString(966355260);
        this.grdView_LNBL_col_PorLiberar.Name = LocalizedText.GetString(966355173);
        this.grdView_LNBL_col_PorLiberar.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_PorLiberar.Visible = true;
        this.grdView_LNBL_col_PorLiberar.VisibleIndex = 6;
        // 
        // grdView_LNBL_col_FinalizadasTotal
        // 
        this.grdView_LNBL_col_FinalizadasTotal.Caption = LocalizedText.GetString(966355156);
        this.grdView_LNBL_col_FinalizadasTotal.DisplayFormat.FormatString = LocalizedText.GetString(966355128);
        this.grdView_LNBL_col_FinalizadasTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
        this.grdView_LNBL_col_FinalizadasTotal.FieldName = LocalizedText.GetString(966355079);
        this.grdView_LNBL_col_FinalizadasTotal.Name = LocalizedText.GetString(966355047);
        this.grdView_LNBL_col_FinalizadasTotal.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_FinalizadasTotal.Visible = true;
        this.grdView_LNBL_col_FinalizadasTotal.VisibleIndex = 7;
        // 
        // grdView_LNBL_col_FinalizadasCorrectas
        // 
        this.grdView_LNBL_col_FinalizadasCorrectas.Caption = LocalizedText.GetString(966355021);
        this.grdView_LNBL_col_FinalizadasCorrectas.FieldName = LocalizedText.GetString(966354998);
        this.grdView_LNBL_col_FinalizadasCorrectas.Name = LocalizedText.GetString(966354967);
        this.grdView_LNBL_col_FinalizadasCorrectas.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_FinalizadasCorrectas.Visible = true;
        this.grdView_LNBL_col_FinalizadasCorrectas.VisibleIndex = 8;
        // 
        // grdView_LNBL_col_FinalizadasIncorrectas
        // 
        this.grdView_LNBL_col_FinalizadasIncorrectas.Caption = LocalizedText.GetString(966356934);
        this.grdView_LNBL_col_FinalizadasIncorrectas.DisplayFormat.FormatString = LocalizedText.GetString(966355128);
        this.grdView_LNBL_col_FinalizadasIncorrectas.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
        this.grdView_LNBL_col_FinalizadasIncorrectas.FieldName = LocalizedText.GetString(966356905);
        this.grdView_LNBL_col_FinalizadasIncorrectas.Name = LocalizedText.GetString(966356873);
        this.grdView_LNBL_col_FinalizadasIncorrectas.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_FinalizadasIncorrectas.Visible = true;
        this.grdView_LNBL_col_FinalizadasIncorrectas.VisibleIndex = 13;
        // 
        // grdView_LNBL_col_FinalizadasLiberadas
        // 
        this.grdView_LNBL_col_FinalizadasLiberadas.Caption = LocalizedText.GetString(966356855);
        this.grdView_LNBL_col_FinalizadasLiberadas.FieldName = LocalizedText.GetString(966356812);
        this.grdView_LNBL_col_FinalizadasLiberadas.Name = LocalizedText.GetString(966356778);
        this.grdView_LNBL_col_FinalizadasLiberadas.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_FinalizadasLiberadas.Visible = true;
        this.grdView_LNBL_col_FinalizadasLiberadas.VisibleIndex = 12;
        // 
        // grdView_LNBL_col_EnProceso
        // 
        this.grdView_LNBL_col_EnProceso.Caption = LocalizedText.GetString(966356750);
        this.grdView_LNBL_col_EnProceso.FieldName = LocalizedText.GetString(966356715);
        this.grdView_LNBL_col_EnProceso.Name = LocalizedText.GetString(966356687);
        this.grdView_LNBL_col_EnProceso.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_EnProceso.Visible = true;
        this.grdView_LNBL_col_EnProceso.VisibleIndex = 11;
        // 
        // grdView_LNBL_col_EnProcesoPendientesRectificar
        // 
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.Caption = LocalizedText.GetString(966356665);
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.DisplayFormat.FormatString = LocalizedText.GetString(966355128);
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.FieldName = LocalizedText.GetString(966356632);
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.Name = LocalizedText.GetString(966356603);
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.Visible = true;
        this.grdView_LNBL_col_EnProcesoPendientesRectificar.VisibleIndex = 10;
        // 
        // grdView_LNBL_col_EnProcesoPendientesRevision
        // 
        this.grdView_LNBL_col_EnProcesoPendientesRevision.Caption = LocalizedText.GetString(966356572);
        this.grdView_LNBL_col_EnProcesoPendientesRevision.FieldName = LocalizedText.GetString(966356536);
        this.grdView_LNBL_col_EnProcesoPendientesRevision.Name = LocalizedText.GetString(966356508);
        this.grdView_LNBL_col_EnProcesoPendientesRevision.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_EnProcesoPendientesRevision.Visible = true;
        this.grdView_LNBL_col_EnProcesoPendientesRevision.VisibleIndex = 9;
        // 
        // grdView_LNBL_col_EnProcesoRectificadas
        // 
        this.grdView_LNBL_col_EnProcesoRectificadas.Caption = LocalizedText.GetString(966356430);
        this.grdView_LNBL_col_EnProcesoRectificadas.DisplayFormat.FormatString = LocalizedText.GetString(966355128);
        this.grdView_LNBL_col_EnProcesoRectificadas.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
        this.grdView_LNBL_col_EnProcesoRectificadas.FieldName = LocalizedText.GetString(966356396);
        this.grdView_LNBL_col_EnProcesoRectificadas.Name = LocalizedText.GetString(966356367);
        this.grdView_LNBL_col_EnProcesoRectificadas.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_EnProcesoRectificadas.Visible = true;
        this.grdView_LNBL_col_EnProcesoRectificadas.VisibleIndex = 14;
        // 
        // grdView_LNBL_col_ConceptosIncorrectos
        // 
        this.grdView_LNBL_col_ConceptosIncorrectos.Caption = LocalizedText.GetString(966356336);
        this.grdView_LNBL_col_ConceptosIncorrectos.FieldName = LocalizedText.GetString(966356303);
        this.grdView_LNBL_col_ConceptosIncorrectos.Name = LocalizedText.GetString(966356267);
        this.grdView_LNBL_col_ConceptosIncorrectos.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_ConceptosIncorrectos.Visible = true;
        this.grdView_LNBL_col_ConceptosIncorrectos.VisibleIndex = 16;
        // 
        // grdView_LNBL_col_verificacionDescripcion
        // 
        this.grdView_LNBL_col_verificacionDescripcion.Caption = LocalizedText.GetString(966356237);
        this.grdView_LNBL_col_verificacionDescripcion.DisplayFormat.FormatString = LocalizedText.GetString(966355128);
        this.grdView_LNBL_col_verificacionDescripcion.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
        this.grdView_LNBL_col_verificacionDescripcion.FieldName = LocalizedText.GetString(966356207);
        this.grdView_LNBL_col_verificacionDescripcion.Name = LocalizedText.GetString(966356174);
        this.grdView_LNBL_col_verificacionDescripcion.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_verificacionDescripcion.Visible = true;
        this.grdView_LNBL_col_verificacionDescripcion.VisibleIndex = 15;
        // 
        // grdView_LNBL_col_Adicional1
        // 
        this.grdView_LNBL_col_Adicional1.Caption = LocalizedText.GetString(966356155);
        this.grdView_LNBL_col_Adicional1.FieldName = LocalizedText.GetString(966356114);
        this.grdView_LNBL_col_Adicional1.Name = LocalizedText.GetString(966356078);
        this.grdView_LNBL_col_Adicional1.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_Adicional1.Visible = true;
        this.grdView_LNBL_col_Adicional1.VisibleIndex = 17;
        // 
        // grdView_LNBL_col_Adicional2
        // 
        this.grdView_LNBL_col_Adicional2.Caption = LocalizedText.GetString(966356048);
        this.grdView_LNBL_col_Adicional2.DisplayFormat.FormatString = LocalizedText.GetString(966355128);
        this.grdView_LNBL_col_Adicional2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
        this.grdView_LNBL_col_Adicional2.FieldName = LocalizedText.GetString(966356017);
        this.grdView_LNBL_col_Adicional2.Name = LocalizedText.GetString(966355984);
        this.grdView_LNBL_col_Adicional2.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_Adicional2.Visible = true;
        this.grdView_LNBL_col_Adicional2.VisibleIndex = 18;
        // 
        // grdView_LNBL_col_Agrupador
        // 
        this.grdView_LNBL_col_Agrupador.Caption = LocalizedText.GetString(966353470);
        this.grdView_LNBL_col_Agrupador.FieldName = LocalizedText.GetString(966353470);
        this.grdView_LNBL_col_Agrupador.Name = LocalizedText.GetString(966349821);
        this.grdView_LNBL_col_Agrupador.OptionsColumn.AllowEdit = false;
        this.grdView_LNBL_col_Agrupador.Visible = true;
        this.grdView_LNBL_col_Agrupador.VisibleIndex = 21;
        // 
        // SmallImageCollection
        // 
        this.SmallImageCollection.ImageSize = new System.Drawing.Size(32, 32);
        this.SmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject(LocalizedText.GetString(966360550))));
        this.SmallImageCollection.Images.SetKeyName(0, LocalizedText.GetString(966354863));
        this.SmallImageCollection.Images.SetKeyName(1, LocalizedText.GetString(966354821));
        this.SmallImageCollection.InsertImage(ImageResources.GetBitmapOne(), LocalizedText.GetString(966354840), typeof(ImageResources), 2);
        this.SmallImageCollection.Images.SetKeyName(2, LocalizedText.GetString(966354840));
        // 
        // BlackListSummaryForm
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(790, 599);
        this.Name = LocalizedText.GetString(966349780);
        this.Text = string.Empty;
        this.Load += new System.EventHandler(this.BlackListSummaryForm_Load);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.GridViewLNBL)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.grdView_LNBL)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.SmallImageCollection)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
}
