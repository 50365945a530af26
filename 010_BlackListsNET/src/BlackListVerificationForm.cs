/*
 * Runs a blacklist verification from a DevExpress ribbon form and shows its results in two grids:
 * a general tab and an individual tab, where the individual tab also takes a free-text RFC list.
 * The Load handler reads configuration, builds the investigation-status submenu, creates the row
 * selectors and splash, and creates verificationProcess, subscribing to its callback. Load must
 * therefore finish before any ribbon handler runs. StartVerification configures and starts the
 * process. VerificationProcess_OnCallback then receives each step, keyed by a string, and binds
 * tables, formats grids, moves the splash and re-enables buttons. Across these calls the form
 * keeps the inherited bEnableEvents flag, isVerifying, lastHistoryId and the two latest result
 * tables, and the send, acknowledgement, status and process actions read them.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraLayout;
using DevExpress.XtraTab;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.eBOOK.Forms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.Forms.Generic;

public sealed class BlackListVerificationForm : eBookGeneralRibbonForm
{
    #region GLOBAL VARIABLES
    /// <summary>
    /// Created in Load; the callback shows it, advances it to full progress and hides it as steps
    /// arrive.
    /// </summary>
    private CTRL_LoadingSplash loadingSplash;
    /// <summary>
    /// Created in Load with a fixed descriptor. Every back-end action on this form goes through it,
    /// and its OnCallback event is what updates the form while a run is in progress.
    /// </summary>
    private CLS_VerificationLNBL verificationProcess;
    /// <summary>
    /// Check-box selection over the individual grid, created in Load. It is null before Load runs,
    /// which is why the process handlers test it for null.
    /// </summary>
    private GridCheckBoxRowSelector individualRowSelector;
    /// <summary>
    /// Check-box selection over the general grid; the handlers pick it or its individual twin by
    /// whichever tab is visible.
    /// </summary>
    private GridCheckBoxRowSelector generalRowSelector;
    /// <summary>
    /// True from StartVerification until a finishing callback step arrives. Finishing steps
    /// re-enable Verify and enable Send and Acknowledgement only while this is true.
    /// </summary>
    private bool isVerifying;
    /// <summary>
    /// Zero means no run id is known. It is cleared when the article type changes and at each
    /// start, and set by a callback step. The send handler uses it only when it is positive and the
    /// last run had the same tab style.
    /// </summary>
    private int lastHistoryId;
    private CLS_Enums_Info.ArticleType articleType;
    private bool autoMode;
    private CLS_Enums_Info.OriginType originType;
    private CLS_Enums_Info.VerificationType verificationType;
    private CLS_Enums_Info.GeneralOrIndividual generalOrIndividual;
    private bool autoSend;
    private CLS_Enums_Info.SaveInvoiceTotals saveInvoiceTotals;
    private CLS_Enums_Info.InvoicesModule invoicesModule;
    private System.ComponentModel.IContainer components;
    private BarButtonItem hiddenBarButtonItem1;
    private BarButtonItem verifyBarButtonItem;
    private RibbonPage mainRibbonPage;
    private RibbonPageGroup verificationRibbonPageGroup;
    private BarButtonItem exportBarButtonItem;
    private BarButtonItem hiddenBarButtonItem2;
    private BarButtonItem sendResultBarButtonItem;
    private BarButtonItem digitizerBarButtonItem;
    private BarButtonItem hiddenBarButtonItem3;
    private BarSubItem investigationStatusBarSubItem;
    private RibbonPageGroup processesRibbonPageGroup;
    private ImageCollection largeImageCollection;
    private RibbonPageGroup toolsRibbonPageGroup;
    private LayoutControl mainLayoutControl;
    private LayoutControlGroup mainLayoutControlGroup;
    private XtraTabControl resultsTabControl;
    private XtraTabPage generalTabPage;
    private XtraTabPage individualTabPage;
    private LayoutControlItem resultsTabLayoutItem;
    private LayoutControl individualLayoutControl;
    private GridControl individualGridControl;
    private GridView individualGridView;
    private PanelControl individualFilterPanel;
    private LayoutControlGroup individualLayoutControlGroup;
    private LayoutControlItem individualFilterLayoutItem;
    private LayoutControlItem individualGridLayoutItem;
    private LabelControl verificationInfoCaptionLabel;
    private EmptySpaceItem leftEmptySpaceItem;
    private LayoutControlItem verificationInfoCaptionLayoutItem;
    private EmptySpaceItem rightEmptySpaceItem;
    private LayoutControl generalLayoutControl;
    private LayoutControlGroup generalLayoutControlGroup;
    private SimpleSeparator simpleSeparator;
    private PanelControl generalFilterPanel;
    private LayoutControlItem generalFilterLayoutItem;
    private GridControl generalGridControl;
    private GridView generalGridView;
    private LayoutControlItem generalGridLayoutItem;
    private DateEdit generalEndDateEdit;
    private DateEdit generalStartDateEdit;
    private LabelControl generalEndDateLabel;
    private LabelControl generalStartDateLabel;
    private ComboBoxEdit generalSecondComboBox;
    private ComboBoxEdit generalFirstComboBox;
    private DateEdit individualEndDateEdit;
    private DateEdit individualStartDateEdit;
    private LabelControl individualEndDateLabel;
    private LabelControl individualStartDateLabel;
    private ComboBoxEdit individualSecondComboBox;
    private ComboBoxEdit individualOriginComboBox;
    private RepositoryItemCheckedComboBoxEdit repositoryItemCheckedComboBoxEdit;
    private RepositoryItemCheckEdit generalImageCheckEdit;
    private RepositoryItemCheckedComboBoxEdit generalCheckedComboBoxEdit;
    private RepositoryItemCheckEdit generalCheckEdit;
    private RepositoryItemCheckEdit individualCheckEdit;
    private RepositoryItemCheckEdit individualImageCheckEdit;
    private PanelControl rfcPanel;
    private LayoutControlItem rfcPanelLayoutItem;
    private LayoutControl rfcLayoutControl;
    private TextBox rfcTextBox;
    private SimpleButton clearRfcButton;
    private LabelControl rfcCaptionLabel;
    private LayoutControlGroup rfcLayoutControlGroup;
    private LayoutControlItem rfcCaptionLayoutItem;
    private EmptySpaceItem rfcLeftEmptySpaceItem;
    private EmptySpaceItem rfcRightEmptySpaceItem;
    private LayoutControlItem clearRfcButtonLayoutItem;
    private EmptySpaceItem clearRfcLeftEmptySpaceItem;
    private EmptySpaceItem clearRfcRightEmptySpaceItem;
    private LayoutControlItem rfcTextBoxLayoutItem;
    private LabelControl verificationInfoLabel;
    private LayoutControlItem verificationInfoLayoutItem;
    private LabelControl verificationTypeCaptionLabel;
    private LabelControl verificationTypeValueLabel;
    private LayoutControlItem verificationTypeValueLayoutItem;
    private LayoutControlItem verificationTypeCaptionLayoutItem;
    private EmptySpaceItem middleEmptySpaceItem;
    private BarButtonItem secondProcessBarButtonItem;
    private BarButtonItem firstProcessBarButtonItem;
    private BarButtonItem acknowledgementBarButtonItem;
    private RibbonPageGroup investigationRibbonPageGroup;
    /// <summary>
    /// Reassigned once per status row in Load, so afterwards it holds the last button created; each
    /// of those buttons has its own click subscription.
    /// </summary>
    private BarButtonItem statusBarButtonItem = new BarButtonItem();
    /// <summary>
    /// Latest general results as delivered by the callback. Acknowledgement and status changes on
    /// the general tab act on this table.
    /// </summary>
    private DataTable generalResultTable = new DataTable();
    /// <summary>
    /// Latest individual results as delivered by the callback, used the same way for the individual
    /// tab.
    /// </summary>
    private DataTable individualResultTable = new DataTable();
    /// <summary>
    /// Status list loaded in Load; the status click handler searches it by caption to find which
    /// status was chosen.
    /// </summary>
    private DataTable investigationStatusTable = new DataTable();
    #endregion

    #region CONSTRUCTORS
    public BlackListVerificationForm()
    {
        // Builds only the controls. The process, selectors and splash are created later, in the
        // Load handler.
        InitializeComponent();
    }
    #endregion

    #region PROPERTIES
    public CLS_Enums_Info.ArticleType GetArticleType()
    {
        return articleType;
    }

    /// <summary>
    /// Any change of article type drops the remembered history id, so a send can never pair a run
    /// id with another article type. Setting the same value again keeps it, e.g. 45 stays 45.
    /// </summary>
    public void SetArticleType(CLS_Enums_Info.ArticleType value)
    {
        if (value != articleType)
            lastHistoryId = 0;
        articleType = value;
    }

    public bool GetAutoMode()
    {
        return autoMode;
    }

    public void SetAutoMode(bool value)
    {
        autoMode = value;
    }

    public CLS_Enums_Info.OriginType GetOriginType()
    {
        return originType;
    }

    public void SetOriginType(CLS_Enums_Info.OriginType value)
    {
        originType = value;
    }

    public CLS_Enums_Info.VerificationType GetVerificationType()
    {
        return verificationType;
    }

    public void SetVerificationType(CLS_Enums_Info.VerificationType value)
    {
        verificationType = value;
    }

    public CLS_Enums_Info.GeneralOrIndividual GetGeneralOrIndividual()
    {
        return generalOrIndividual;
    }

    public void SetGeneralOrIndividual(CLS_Enums_Info.GeneralOrIndividual value)
    {
        generalOrIndividual = value;
    }

    public bool IsAutoSend()
    {
        return autoSend;
    }

    public void SetAutoSend(bool value)
    {
        autoSend = value;
    }

    public CLS_Enums_Info.SaveInvoiceTotals GetSaveInvoiceTotals()
    {
        return saveInvoiceTotals;
    }

    public void SetSaveInvoiceTotals(CLS_Enums_Info.SaveInvoiceTotals value)
    {
        saveInvoiceTotals = value;
    }

    public CLS_Enums_Info.InvoicesModule GetInvoicesModule()
    {
        return invoicesModule;
    }

    /// <summary>The RFC list of an individual check, as the user gives it.</summary>
    public void SetRfcs(string value)
    {
        // StartVerification reads this text box when a run starts, so a value set here feeds the
        // next run launched from the individual tab.
        rfcTextBox.Text = value;
    }

    public void SetInvoicesModule(CLS_Enums_Info.InvoicesModule value)
    {
        invoicesModule = value;
    }
    #endregion

    #region METHODS
    /// <summary>
    /// Builds the fixed process descriptor handed to the verification process in Load. Its flags
    /// (not automatic, form-driven, no server0) match the flags StartVerification sets again before
    /// each start.
    /// </summary>
    private CLS_LorvavexProcess_Info CreateProcessInfo()
    {
        return new CLS_LorvavexProcess_Info
        {
            Id = 1,
            PROCESSID = LocalizedText.a(966359707),
            MODULE = LocalizedText.a(966359616),
            NAME = LocalizedText.a(966347880),
            DESCRIPTION = LocalizedText.a(966347849),
            ISAUTO = false,
            SERVER0 = false,
            FORM = true,
            SERVER0IP = LocalizedText.a(966359539),
            SERVER0PORT = 3578
        };
    }

    /// <summary>
    /// Chooses general or individual mode from the visible tab, resets the previous results, copies
    /// the form's settings into verificationProcess and starts it. Results come back asynchronously
    /// through VerificationProcess_OnCallback.
    /// </summary>
    private void StartVerification()
    {
        // bEnableEvents is false while a run or a send is under way, so a repeated click does
        // nothing.
        if (!bEnableEvents)
            return;

        // The flag is cleared before the origin dialog opens, so a click that arrives during the
        // dialog is ignored. Every early exit must set it back to true.
        bEnableEvents = false;
        if (resultsTabControl.SelectedTabPage == generalTabPage)
        {
            SetGeneralOrIndividual(CLS_Enums_Info.GeneralOrIndividual.General);
            // General runs need the user to pick an origin. Cancelling restores the flag and
            // starts nothing.
            if (!SelectOriginType())
            {
                bEnableEvents = true;
                return;
            }
        }
        else
        {
            SetGeneralOrIndividual(CLS_Enums_Info.GeneralOrIndividual.Individual);
            // Individual runs always cover every origin; the origin is not asked for.
            SetOriginType(CLS_Enums_Info.OriginType.All);
        }

        isVerifying = true;
        // Zeroed so that a send made before the new run reports its id cannot reuse the previous
        // run's id.
        lastHistoryId = 0;
        // Only the general grid is unbound here. The individual grid keeps its rows until a
        // callback step assigns it a new data source.
        generalGridControl.DataSource = null;
        verifyBarButtonItem.Enabled = false;
        generalResultTable.Clear();
        individualResultTable.Clear();

        // The settings are read into locals first and then copied onto the process one by one.
        CLS_Enums_Info.ArticleType currentArticleType = GetArticleType();
        CLS_Enums_Info.OriginType currentOriginType = GetOriginType();
        CLS_Enums_Info.VerificationType currentVerificationType = GetVerificationType();
        CLS_Enums_Info.GeneralOrIndividual currentStyle = GetGeneralOrIndividual();
        string rfcs = rfcTextBox.Text;

        // Put the process in interactive mode before each start, the same flags the export handler
        // sets.
        verificationProcess.SetIsAuto(false);
        verificationProcess.SetWithForm(true);
        verificationProcess.SetWithServer0(false);
        verificationProcess.VerifyType = currentVerificationType;
        verificationProcess.ArtType = currentArticleType;
        verificationProcess.OriginType = currentOriginType;
        verificationProcess.StyleType = currentStyle;
        verificationProcess.RFCs = rfcs;
        verificationProcess.AutoSend = IsAutoSend();
        verificationProcess.InvoiceMod = GetInvoicesModule();
        verificationProcess.SaveInvoice = GetSaveInvoiceTotals();
        // bEnableEvents stays false after this call. Within this form, only the callback step that
        // hides the splash sets it true again.
        verificationProcess.Start();
    }

    /// <summary>
    /// Shows a combo dialog listing the OriginType names and returns true with the origin stored,
    /// or false if the user cancels.
    /// </summary>
    private bool SelectOriginType()
    {
        xFrmSimpleComboSelector selector = new xFrmSimpleComboSelector();
        selector.Text = LocalizedText.a(966347837);
        selector.InstructionsLabelControl.Text = LocalizedText.a(966347789);
        selector.LabelControl.Text = LocalizedText.a(966341626);
        selector.StartPosition = FormStartPosition.CenterScreen;
        // Names are added in declaration order and the chosen index is cast straight back to the
        // enum. This relies on the enum values running 0, 1, 2… in that order; e.g. picking the
        // third name stores the value 2.
        foreach (string name in Enum.GetNames(typeof(CLS_Enums_Info.OriginType)))
        {
            selector.ComboBoxEdit.Properties.Items.Add(name);
        }
        // Preselects the first name, so accepting the dialog unchanged stores the value 0.
        selector.ComboBoxEdit.SelectedIndex = 0;
        if (selector.ShowDialog() == DialogResult.OK && selector.ComboBoxEdit.SelectedIndex >= 0)
        {
            SetOriginType((CLS_Enums_Info.OriginType)selector.ComboBoxEdit.SelectedIndex);
            // The dialog is disposed on both paths after its selection has been read.
            selector.Dispose();
            return true;
        }
        selector.Dispose();
        return false;
    }

    /// <summary>
    /// Gives the general grid's check column an image-based check editor after new results are
    /// bound. The ColumnEdit == null test means a later result load that already has an editor
    /// skips the column.
    /// </summary>
    private void ConfigureGeneralCheckColumn()
    {
        foreach (GridColumn column in generalGridView.Columns)
        {
            if (column.FieldName == LocalizedText.a(966341572) && column.ColumnEdit == null)
            {
                // The editor is added to the grid's own repository, so its lifetime follows the
                // grid control.
                RepositoryItemCheckEdit checkEdit = (RepositoryItemCheckEdit)generalGridControl.RepositoryItems.Add(LocalizedText.a(966341589));
                checkEdit.ImageOptions.ImageChecked = ImageResources.GetBitmapTwo();
                checkEdit.ImageOptions.ImageUnchecked = ImageResources.GetBitmapThree();
                checkEdit.CheckStyle = CheckStyles.UserDefined;
                // The column is fetched again by field name, which resolves to the same column the
                // loop matched.
                GridColumn checkColumn = generalGridView.Columns[LocalizedText.a(966341572)];
                checkColumn.ColumnEdit = checkEdit;
                checkColumn.Caption = checkColumn.Caption + LocalizedText.a(966341572);
            }
        }
    }

    /// <summary>
    /// Same setup as the general version, for the individual grid and its repository.
    /// </summary>
    private void ConfigureIndividualCheckColumn()
    {
        foreach (GridColumn column in individualGridView.Columns)
        {
            if (column.FieldName == LocalizedText.a(966341572) && column.ColumnEdit == null)
            {
                RepositoryItemCheckEdit checkEdit = (RepositoryItemCheckEdit)individualGridControl.RepositoryItems.Add(LocalizedText.a(966341589));
                checkEdit.ImageOptions.ImageChecked = ImageResources.GetBitmapTwo();
                checkEdit.ImageOptions.ImageUnchecked = ImageResources.GetBitmapThree();
                checkEdit.CheckStyle = CheckStyles.UserDefined;
                GridColumn checkColumn = individualGridView.Columns[LocalizedText.a(966341572)];
                checkColumn.ColumnEdit = checkEdit;
                checkColumn.Caption = checkColumn.Caption + LocalizedText.a(966341572);
            }
        }
    }

    /// <summary>
    /// Asks the history store for the latest stored verification of the current article type and
    /// the given style. Returns its Id, or 0 when none exists; the send handler treats 0 as
    /// "nothing to send".
    /// </summary>
    private int GetLastHistoryId(CLS_Enums_Info.GeneralOrIndividual style)
    {
        CLS_HistorialVerificacionArticulo69Info history = new CLS_HistorialVerificacionArticulo69BAL().GetLastHistorial(GetArticleType(), style);
        if (history != null)
            return history.Id;
        return 0;
    }
    #endregion

    #region EVENTS
    /// <summary>
    /// Runs once when the form loads. The object creation order here is what every later handler
    /// depends on.
    /// </summary>
    private void BlackListVerificationForm_Load(object sender, EventArgs e)
    {
        CLS_ConfiguracionLNInfo generalConfig = new CLS_ConfiguracionLNBAL().GetGeneralConfigInfo();
        ConfigurationForm configurationForm = new ConfigurationForm();
        // A missing configuration, or either download directory left empty, opens the
        // configuration dialog modally. Load continues whatever the dialog returns.
        if (generalConfig == null)
        {
            configurationForm.ShowDialog();
        }
        else if (string.IsNullOrEmpty(generalConfig.DirDescargaCSV) || string.IsNullOrEmpty(generalConfig.DirDescargaXML))
        {
            configurationForm.ShowDialog();
        }
        configurationForm.Dispose();

        // Builds the status submenu: one ribbon button per status row, with its caption and Id
        // taken from the row. All the buttons share one click handler, which works out the status
        // from the caption.
        CLS_EstatusInvestigacionBAL statusBal = new CLS_EstatusInvestigacionBAL();
        investigationStatusTable = statusBal.ListaEstatusInvestigacion();
        foreach (DataRow row in investigationStatusTable.Rows)
        {
            statusBarButtonItem = new BarButtonItem(RibbonControl.Manager, row[LocalizedText.a(966341541)].ToString());
            // Convert.ToInt32 throws if this column holds a non-numeric value, and Load has no
            // catch around it.
            statusBarButtonItem.Id = Convert.ToInt32(row[LocalizedText.a(966359764)]);
            statusBarButtonItem.ItemClick += statusBarButtonItem_ItemClick;
            investigationStatusBarSubItem.AddItem(statusBarButtonItem);
        }

        // The selectors attach check-box selection to the grids. The process, acknowledgement,
        // status and digitizer handlers all need them.
        individualRowSelector = new GridCheckBoxRowSelector(individualGridView);
        generalRowSelector = new GridCheckBoxRowSelector(generalGridView);
        FormNameBarStaticItem.Caption = Name;
        loadingSplash = new CTRL_LoadingSplash(this);

        // The process must exist and be subscribed before any Start, send or status call, because
        // all results come back through OnCallback.
        CLS_LorvavexProcess_Info processInfo = CreateProcessInfo();
        verificationProcess = new CLS_VerificationLNBL(processInfo, string.Empty);
        verificationProcess.OnCallback += VerificationProcess_OnCallback;
        // Article69 loads the Article69 defaults; every other article type loads the Article69B
        // defaults. The origin is always All here.
        if (GetArticleType() == CLS_Enums_Info.ArticleType.Article69)
            verificationProcess.LoadDefaultValues(CLS_Enums_Info.OriginType.All, Convert.ToInt32(CLS_Enums_Info.ArticleType.Article69), GetVerificationType());
        else
            verificationProcess.LoadDefaultValues(CLS_Enums_Info.OriginType.All, Convert.ToInt32(CLS_Enums_Info.ArticleType.Article69B), GetVerificationType());
        // Selects the first origin entry, the one before the two strings that the digitizer
        // handler compares against.
        individualOriginComboBox.SelectedIndex = 0;
    }

    private void verifyBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        // All checks and guards live in StartVerification.
        StartVerification();
    }

    private void clearRfcButton_Click(object sender, EventArgs e)
    {
        // Clears the RFC list so that the next individual run starts with no RFCs.
        rfcTextBox.Text = string.Empty;
    }

    /// <summary>
    /// Exports the visible tab's grid to a spreadsheet and opens it. Any failure is shown in an
    /// error box instead of being thrown.
    /// </summary>
    private void exportBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        try
        {
            // Sets the process flags to interactive mode, the same flags StartVerification sets
            // before a start.
            verificationProcess.SetIsAuto(false);
            verificationProcess.SetWithForm(true);
            verificationProcess.SetWithServer0(false);
            if (resultsTabControl.SelectedTabPage == generalTabPage)
                CLS_Excel.ExportAndOpenExcelFile(generalGridControl);
            else
                CLS_Excel.ExportAndOpenExcelFile(individualGridControl);
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }

    /// <summary>
    /// Handles every progress message from verificationProcess. It compares StepCustom against
    /// fixed keys and runs the one matching branch; a step matching no key is ignored. Every
    /// exception from a branch is caught and shown in a message box.
    /// </summary>
    private void VerificationProcess_OnCallback(object sender, CLS_BackgroundResponseInfo response)
    {
        try
        {
            string step = response.StepCustom;
            // Start-of-work step: shows the splash with the response messages and blocks other
            // ribbon handlers through bEnableEvents.
            if (step == LocalizedText.a(966360007))
            {
                bEnableEvents = false;
                loadingSplash.Show(response.MssgGral, response.MssgDet);
                if (isVerifying)
                    verifyBarButtonItem.Enabled = false;
            }
            else if (step == LocalizedText.a(966360021))
            {
                // Binds an interim table to the individual grid without storing it or setting up
                // its columns.
                individualGridControl.DataSource = response.TableValue;
                individualGridControl.RefreshDataSource();
            }
            else if (step == LocalizedText.a(966359972))
            {
                // Completion step: fills the bar to 100 and holds it for one second so the full
                // bar is seen, then reports success. The buttons are unlocked only if this form
                // started the run.
                loadingSplash.SetProgressValue(100);
                loadingSplash.Refresh();
                System.Threading.Thread.Sleep(1000);
                MessageBox.Show(LocalizedText.a(966359879), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
                if (isVerifying)
                {
                    verifyBarButtonItem.Enabled = true;
                    isVerifying = false;
                    sendResultBarButtonItem.Enabled = true;
                    acknowledgementBarButtonItem.Enabled = true;
                }
            }
            else if (step == LocalizedText.a(966359989))
            {
                // Within this form this is the only place where bEnableEvents becomes true again
                // after a start or a send, together with hiding the splash.
                bEnableEvents = true;
                loadingSplash.Hide();
            }
            else if (step == LocalizedText.a(966359947))
            {
                // A finished-with-notice step: shows the process message, then unlocks the buttons
                // the same way the completion step does.
                MessageBox.Show(response.MssgGral, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
                if (isVerifying)
                {
                    verifyBarButtonItem.Enabled = true;
                    isVerifying = false;
                    sendResultBarButtonItem.Enabled = true;
                    acknowledgementBarButtonItem.Enabled = true;
                }
            }
            else if (step == LocalizedText.a(966359956))
            {
                // Failure step: shows the process message as an error and still unlocks the
                // buttons so the user can retry.
                MessageBox.Show(response.MssgGral, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
                if (isVerifying)
                {
                    verifyBarButtonItem.Enabled = true;
                    isVerifying = false;
                    sendResultBarButtonItem.Enabled = true;
                    acknowledgementBarButtonItem.Enabled = true;
                }
            }
            else if (step == LocalizedText.a(966341559))
            {
                // Final individual results: bound, stored for acknowledgement and status changes,
                // expanded, and given the image check editor.
                individualGridControl.DataSource = response.TableValue;
                individualGridControl.RefreshDataSource();
                individualResultTable = response.TableValue;
                individualGridView.ExpandAllGroups();
                ConfigureIndividualCheckColumn();
            }
            else if (step == LocalizedText.a(966341526))
            {
                // Final general results, handled the same way as the individual ones.
                generalGridControl.DataSource = response.TableValue;
                generalGridControl.RefreshDataSource();
                generalResultTable = response.TableValue;
                generalGridView.ExpandAllGroups();
                ConfigureGeneralCheckColumn();
            }
            else if (step == LocalizedText.a(966341488))
            {
                // The text set here is also passed to AcuseVerificacion by the acknowledgement
                // handler.
                verificationInfoLabel.Text = response.StrValue;
            }
            else if (step == LocalizedText.a(966345086))
            {
                // The caption depends on whether the run was by RFC. A null value is shown as an
                // empty label.
                if (GetVerificationType() == CLS_Enums_Info.VerificationType.ByRfc)
                    verificationTypeCaptionLabel.Text = LocalizedText.a(966341403);
                else
                    verificationTypeCaptionLabel.Text = LocalizedText.a(966341356);
                verificationTypeValueLabel.Text = response.StrValue ?? string.Empty;
            }
            else if (step == LocalizedText.a(966341458))
            {
                // The date column's name depends on the article type: Article69 uses one name, any
                // other type the other. Both grids get the same custom display format, and a
                // missing column throws into the catch below.
                string dateColumn = GetArticleType() == CLS_Enums_Info.ArticleType.Article69 ? LocalizedText.a(966341335) : LocalizedText.a(966341250);
                generalGridView.Columns[dateColumn].DisplayFormat.FormatString = LocalizedText.a(966341299);
                generalGridView.Columns[dateColumn].DisplayFormat.FormatType = FormatType.Custom;
                individualGridView.Columns[dateColumn].DisplayFormat.FormatString = LocalizedText.a(966341299);
                individualGridView.Columns[dateColumn].DisplayFormat.FormatType = FormatType.Custom;

                // Earlier grouping is cleared, then both views are grouped by two fixed columns.
                // Wrapping the change in BeginSort/EndSort makes each view regroup once instead of
                // once per GroupIndex change.
                generalGridView.ClearGrouping();
                individualGridView.ClearGrouping();

                GridColumn generalFirstGroupColumn = generalGridView.Columns[LocalizedText.a(966341218)];
                GridColumn generalSecondGroupColumn = generalGridView.Columns[LocalizedText.a(966341229)];
                generalGridView.BeginSort();
                GridColumn individualFirstGroupColumn = individualGridView.Columns[LocalizedText.a(966341218)];
                GridColumn individualSecondGroupColumn = individualGridView.Columns[LocalizedText.a(966341229)];
                individualGridView.BeginSort();
                generalFirstGroupColumn.GroupIndex = 0;
                generalSecondGroupColumn.GroupIndex = 1;
                individualFirstGroupColumn.GroupIndex = 0;
                individualSecondGroupColumn.GroupIndex = 1;
                generalGridView.EndSort();
                generalGridView.ExpandAllGroups();
                individualGridView.EndSort();
                individualGridView.ExpandAllGroups();

                // Adds a count footer on one column of each grid. Summary.Clear comes first so a
                // repeated step replaces the count instead of adding a second one.
                GridColumnSummaryItem generalSummary = new GridColumnSummaryItem();
                generalSummary.FieldName = LocalizedText.a(966341242);
                generalSummary.SummaryType = SummaryItemType.Count;
                generalSummary.DisplayFormat = LocalizedText.a(966341184);
                generalGridView.Columns[LocalizedText.a(966341242)].Summary.Clear();
                generalGridView.Columns[LocalizedText.a(966341242)].Summary.Add(generalSummary);

                GridColumnSummaryItem individualSummary = new GridColumnSummaryItem();
                individualSummary.FieldName = LocalizedText.a(966341242);
                individualSummary.SummaryType = SummaryItemType.Count;
                individualSummary.DisplayFormat = LocalizedText.a(966341184);
                individualGridView.Columns[LocalizedText.a(966341242)].Summary.Clear();
                individualGridView.Columns[LocalizedText.a(966341242)].Summary.Add(individualSummary);

                // A single group summary object is shared by both views. Clearing both collections
                // first keeps one per view when this step repeats.
                GridGroupSummaryItem groupSummary = new GridGroupSummaryItem();
                groupSummary.FieldName = LocalizedText.a(966341242);
                groupSummary.SummaryType = SummaryItemType.Count;
                groupSummary.DisplayFormat = LocalizedText.a(966341211);
                generalGridView.GroupSummary.Clear();
                individualGridView.GroupSummary.Clear();
                generalGridView.GroupSummary.Add(groupSummary);
                individualGridView.GroupSummary.Add(groupSummary);
            }
            else if (step == LocalizedText.a(966341409))
            {
                // Records the id of this run's stored history; the send handler prefers it over
                // the stored lookup.
                lastHistoryId = response.IntValue;
            }
            else if (step == LocalizedText.a(966341424))
            {
                // Opens the report dialog with the dataset carried in Obj and the report path
                // carried in StrValue.
                new xEBR170010 { ReportSource = (DataSet)response.Obj, RPTPath = response.StrValue }.ShowDialog();
            }
            else if (step == LocalizedText.a(966341380))
            {
                // Replaces the field with the submenu object carried in the response.
                investigationStatusBarSubItem = new BarSubItem();
                investigationStatusBarSubItem = (BarSubItem)response.Obj;
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }

    /// <summary>
    /// Launches an external program for one checked row. It needs a registered satellite, a subset
    /// configuration and exactly one checked row on the visible tab; each missing requirement ends
    /// with an information message.
    /// </summary>
    private void firstProcessBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        CLS_SatelliteBAL satelliteBal = new CLS_SatelliteBAL();
        if (satelliteBal.GetSatellite(LocalizedText.a(966341165)) != null)
        {
            CLS_SubsetInfo subset = new CLS_SubSet().GetSubSetConfiguration(LocalizedText.a(966341181));
            if (subset == null)
            {
                MessageBox.Show(LocalizedText.a(966341089), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // Builds the launch descriptor with fixed values; only OptionTypeId comes from the
            // subset that was found.
            CLS_ButtonInfo buttonInfo = new CLS_ButtonInfo();
            buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Process;
            buttonInfo.MinetraParameters = LocalizedText.a(966341038);
            buttonInfo.Description = LocalizedText.a(966341023);
            buttonInfo.Enabled = true;
            buttonInfo.Id = 10000;
            buttonInfo.IdConfiguracion = 1;
            buttonInfo.OptionTypeId = subset.Id.ToString();
            buttonInfo.Order = 1;
            buttonInfo.ProcessType = CLS_ButtonInfo.eType.Program;
            buttonInfo.ProgramName = LocalizedText.a(966340990);
            buttonInfo.ProgramSectionName = string.Empty;
            buttonInfo.Prompt = LocalizedText.a(966340949);

            GridCheckBoxRowSelector selector = resultsTabControl.SelectedTabPage == generalTabPage ? generalRowSelector : individualRowSelector;
            // Exactly one row is required: with 0 or 2 checked rows the code falls through to the
            // information message below.
            if (selector != null && selector.SelectedCount == 1)
            {
                DataRowView selectedRow = selector.GetSelectedRow(0) as DataRowView;
                Hashtable parameters = new Hashtable();
                // Two parameters go to the program: the value of the column that the grids count
                // in their footer, and the row's origin value.
                parameters.Add(LocalizedText.a(966340913), selectedRow[LocalizedText.a(966341242)].ToString());
                parameters.Add(LocalizedText.a(966340869), selectedRow[LocalizedText.a(966340889)].ToString());
                new CLS_Process().ExecuteProcess(buttonInfo, parameters);
                return;
            }
            MessageBox.Show(LocalizedText.a(966340836), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
            return;
        }
        // Only when the satellite is missing are both grids' selections cleared, after the
        // message.
        MessageBox.Show(LocalizedText.a(966340821), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
        generalRowSelector.ClearSelection();
        individualRowSelector.ClearSelection();
    }

    /// <summary>
    /// Sends the visible tab's results under a history id after the user confirms and gives
    /// addresses in the settings dialog. It uses the same bEnableEvents guard as StartVerification.
    /// </summary>
    private void sendResultBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        if (!bEnableEvents)
            return;

        bEnableEvents = false;
        DataTable resultTable;
        CLS_Enums_Info.GeneralOrIndividual style;
        if (resultsTabControl.SelectedTabPage == generalTabPage)
        {
            style = CLS_Enums_Info.GeneralOrIndividual.General;
            // The cast passes null through when the grid has no data source, for example right
            // after a general run has started.
            resultTable = (DataTable)generalGridControl.DataSource;
        }
        else
        {
            style = CLS_Enums_Info.GeneralOrIndividual.Individual;
            resultTable = (DataTable)individualGridControl.DataSource;
        }

        // Zero means there is no stored history for this article type and tab style. The send is
        // refused then, even if lastHistoryId is set. If one exists, a positive lastHistoryId from
        // the latest run of the same tab style wins: a stored 41 with a reported 45 sends 45.
        int historyId = GetLastHistoryId(style);
        if (historyId == 0)
        {
            MessageBox.Show(LocalizedText.a(966340739));
            bEnableEvents = true;
            return;
        }
        if (lastHistoryId > 0 && GetGeneralOrIndividual() == style)
            historyId = lastHistoryId;

        // Answering No only restores the guard; nothing is sent.
        if (MessageBox.Show(LocalizedText.a(966353386), LocalizedText.a(966353318), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
        {
            SettingsForm settingsForm = new SettingsForm();
            // Closing the settings dialog without accepting it sends nothing.
            if (settingsForm.ShowDialog() != DialogResult.OK)
            {
                settingsForm.Dispose();
                bEnableEvents = true;
                return;
            }
            // Both fields are read before the dialog is disposed.
            string email = settingsForm.emailEdit.Text;
            string confirmation = settingsForm.confirmEdit.Text;
            settingsForm.Dispose();
            // Auto-send is switched off for this manual send and then restored, so the process
            // setting is the same before and after the call.
            bool previousAutoSend = verificationProcess.AutoSend;
            verificationProcess.AutoSend = false;
            verificationProcess.SendResult(historyId, GetArticleType(), resultTable, email, confirmation);
            verificationProcess.AutoSend = previousAutoSend;
        }
        else
        {
            bEnableEvents = true;
        }
    }

    /// <summary>
    /// Acknowledges the checked rows of the visible tab against that tab's stored result table,
    /// passing the text of the info label. With no checked rows it shows an error instead.
    /// </summary>
    private void acknowledgementBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        try
        {
            if (resultsTabControl.SelectedTabPage == generalTabPage)
            {
                if (generalRowSelector.SelectedCount > 0)
                    verificationProcess.AcuseVerificacion(generalResultTable, GetArticleType(), generalRowSelector, verificationInfoLabel.Text);
                else
                    MessageBox.Show(LocalizedText.a(966340710), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else
            {
                if (individualRowSelector.SelectedCount > 0)
                    verificationProcess.AcuseVerificacion(individualResultTable, GetArticleType(), individualRowSelector, verificationInfoLabel.Text);
                else
                    MessageBox.Show(LocalizedText.a(966340710), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }

    /// <summary>
    /// Changes the investigation status of the checked rows on the visible tab, using the clicked
    /// submenu button to find the status.
    /// </summary>
    private void statusBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        try
        {
            string message = string.Empty;
            string status = string.Empty;
            foreach (DataRow row in investigationStatusTable.Rows)
            {
                // The first row whose caption equals the button's caption wins, so duplicate
                // captions always resolve to the earlier row.
                if (e.Item.Caption == row[LocalizedText.a(966341541)].ToString())
                {
                    // One fixed caption maps to an empty status; every other caption becomes the
                    // status text itself. An empty status selects the other confirmation wording
                    // below.
                    status = string.Equals(row[LocalizedText.a(966341541)].ToString(), LocalizedText.a(966340677)) ? string.Empty : row[LocalizedText.a(966341541)].ToString();
                    break;
                }
            }

            bool isGeneral = resultsTabControl.SelectedTabPage == generalTabPage;
            GridCheckBoxRowSelector selector = isGeneral ? generalRowSelector : individualRowSelector;
            if (selector.SelectedCount > 0)
            {
                // The wording depends on the count: 1 row uses the singular noun and a fixed count
                // text, while e.g. 3 rows use the plural noun with the number 3 placed between two
                // fixed pieces.
                string noun = selector.SelectedCount == 1 ? LocalizedText.a(966340612) : LocalizedText.a(966340664);
                string count = selector.SelectedCount == 1 ? LocalizedText.a(966342645) : LocalizedText.a(966340625) + selector.SelectedCount + LocalizedText.a(966340633);
                if (string.IsNullOrWhiteSpace(status))
                    message = LocalizedText.a(966340703) + noun + count;
                else
                    message = LocalizedText.a(966342604) + status + LocalizedText.a(966342578) + noun + count;

                // Only Yes applies the change, to the selector and result table of the same tab
                // that was counted.
                if (MessageBox.Show(message, LocalizedText.a(966342586), MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    if (isGeneral)
                        verificationProcess.CambiarEstatusInvestigacion(generalRowSelector, status, GetArticleType(), CLS_Enums_Info.GeneralOrIndividual.General, generalResultTable);
                    else
                        verificationProcess.CambiarEstatusInvestigacion(individualRowSelector, status, GetArticleType(), CLS_Enums_Info.GeneralOrIndividual.Individual, individualResultTable);
                }
            }
            else
            {
                MessageBox.Show(LocalizedText.a(966340710), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }

    /// <summary>
    /// Same flow as the first process handler, with its own satellite key, subset key, description,
    /// program name and prompt; the two row parameters are built identically.
    /// </summary>
    private void secondProcessBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        CLS_SatelliteBAL satelliteBal = new CLS_SatelliteBAL();
        if (satelliteBal.GetSatellite(LocalizedText.a(966342550)) != null)
        {
            CLS_SubsetInfo subset = new CLS_SubSet().GetSubSetConfiguration(LocalizedText.a(966342503));
            if (subset == null)
            {
                MessageBox.Show(LocalizedText.a(966341089), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            CLS_ButtonInfo buttonInfo = new CLS_ButtonInfo();
            buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Process;
            buttonInfo.MinetraParameters = LocalizedText.a(966341038);
            buttonInfo.Description = LocalizedText.a(966342468);
            buttonInfo.Enabled = true;
            buttonInfo.Id = 10000;
            buttonInfo.IdConfiguracion = 1;
            buttonInfo.OptionTypeId = subset.Id.ToString();
            buttonInfo.Order = 1;
            buttonInfo.ProcessType = CLS_ButtonInfo.eType.Program;
            buttonInfo.ProgramName = LocalizedText.a(966342455);
            buttonInfo.ProgramSectionName = string.Empty;
            buttonInfo.Prompt = LocalizedText.a(966342415);

            GridCheckBoxRowSelector selector = resultsTabControl.SelectedTabPage == generalTabPage ? generalRowSelector : individualRowSelector;
            if (selector != null && selector.SelectedCount == 1)
            {
                DataRowView selectedRow = selector.GetSelectedRow(0) as DataRowView;
                Hashtable parameters = new Hashtable();
                parameters.Add(LocalizedText.a(966340913), selectedRow[LocalizedText.a(966341242)].ToString());
                parameters.Add(LocalizedText.a(966340869), selectedRow[LocalizedText.a(966340889)].ToString());
                new CLS_Process().ExecuteProcess(buttonInfo, parameters);
                return;
            }
            MessageBox.Show(LocalizedText.a(966340836), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
            return;
        }
        MessageBox.Show(LocalizedText.a(966342372), LocalizedText.a(966357290), MessageBoxButtons.OK, MessageBoxIcon.Information);
        generalRowSelector.ClearSelection();
        individualRowSelector.ClearSelection();
    }

    /// <summary>
    /// Opens the digitizer dialog for one checked row, passing the row's RFC column value, its
    /// origin as an enum, and the current article type.
    /// </summary>
    private void digitizerBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
    {
        string rfc = string.Empty;
        string origin = string.Empty;
        CLS_Enums_Info.OriginType selectedOrigin = CLS_Enums_Info.OriginType.All;
        try
        {
            GridCheckBoxRowSelector selector = resultsTabControl.SelectedTabPage == generalTabPage ? generalRowSelector : individualRowSelector;
            // With no checked rows this warning appears, and the else branch below then shows its
            // own warning and returns.
            if (selector != null && selector.SelectedCount == 0)
            {
                MessageBox.Show(LocalizedText.a(966342355), LocalizedText.a(966342320), MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            if (selector != null && selector.SelectedCount == 1)
            {
                DataRowView selectedRow = selector.GetSelectedRow(0) as DataRowView;
                rfc = selectedRow[LocalizedText.a(966341242)].ToString();
                origin = selectedRow[LocalizedText.a(966340889)].ToString();
                // A row with an empty origin cannot be opened and stops here.
                if (string.IsNullOrEmpty(origin))
                {
                    MessageBox.Show(LocalizedText.a(966342278), LocalizedText.a(966342320), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
                // These are two of the strings listed in the individual origin combo. A match
                // selects Issued or Received; any other non-empty value keeps All.
                if (origin == LocalizedText.a(966358729))
                    selectedOrigin = CLS_Enums_Info.OriginType.Issued;
                if (origin == LocalizedText.a(966350120))
                    selectedOrigin = CLS_Enums_Info.OriginType.Received;
            }
            else
            {
                MessageBox.Show(LocalizedText.a(966342252), LocalizedText.a(966342320), MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            DigitizerForm digitizerForm = new DigitizerForm();
            digitizerForm.SetRfc(rfc);
            digitizerForm.SetOrigin(selectedOrigin);
            digitizerForm.SetArticleType(GetArticleType());
            digitizerForm.ShowDialog();
        }
        catch (Exception ex)
        {
            // Any failure is reported with a fixed prefix before the exception message.
            MessageBox.Show(LocalizedText.a(966342196) + ex.Message);
        }
    }
    #endregion

    #region DESIGNER
    /// <summary>
    /// Disposes the designer container, which holds the large image collection, then lets the base
    /// form release its own resources.
    /// </summary>
    protected override void Dispose(bool disposing)
    {
        if (disposing && components != null)
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    /// <summary>
    /// Designer-built layout: two tabbed grids, read-only, with an always-visible find panel and
    /// footers; a hidden filter panel on each tab; and the RFC panel beside the individual grid. It
    /// also wires the ribbon clicks, the clear button and the Load handler. Acknowledgement starts
    /// disabled until a run finishes.
    /// </summary>
    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BlackListVerificationForm));
        this.mainRibbonPage = new RibbonPage();
        this.verificationRibbonPageGroup = new RibbonPageGroup();
        this.verifyBarButtonItem = new BarButtonItem();
        this.hiddenBarButtonItem1 = new BarButtonItem();
        this.hiddenBarButtonItem2 = new BarButtonItem();
        this.sendResultBarButtonItem = new BarButtonItem();
        this.acknowledgementBarButtonItem = new BarButtonItem();
        this.exportBarButtonItem = new BarButtonItem();
        this.digitizerBarButtonItem = new BarButtonItem();
        this.hiddenBarButtonItem3 = new BarButtonItem();
        this.investigationStatusBarSubItem = new BarSubItem();
        this.largeImageCollection = new ImageCollection(this.components);
        this.processesRibbonPageGroup = new RibbonPageGroup();
        this.secondProcessBarButtonItem = new BarButtonItem();
        this.firstProcessBarButtonItem = new BarButtonItem();
        this.toolsRibbonPageGroup = new RibbonPageGroup();
        this.mainLayoutControl = new LayoutControl();
        this.verificationTypeCaptionLabel = new LabelControl();
        this.verificationTypeValueLabel = new LabelControl();
        this.verificationInfoLabel = new LabelControl();
        this.resultsTabControl = new XtraTabControl();
        this.generalTabPage = new XtraTabPage();
        this.generalLayoutControl = new LayoutControl();
        this.generalGridControl = new GridControl();
        this.generalGridView = new GridView();
        this.generalCheckedComboBoxEdit = new RepositoryItemCheckedComboBoxEdit();
        this.generalImageCheckEdit = new RepositoryItemCheckEdit();
        this.generalCheckEdit = new RepositoryItemCheckEdit();
        this.generalFilterPanel = new PanelControl();
        this.generalEndDateEdit = new DateEdit();
        this.generalStartDateEdit = new DateEdit();
        this.generalEndDateLabel = new LabelControl();
        this.generalStartDateLabel = new LabelControl();
        this.generalSecondComboBox = new ComboBoxEdit();
        this.generalFirstComboBox = new ComboBoxEdit();
        this.generalLayoutControlGroup = new LayoutControlGroup();
        this.generalFilterLayoutItem = new LayoutControlItem();
        this.generalGridLayoutItem = new LayoutControlItem();
        this.individualTabPage = new XtraTabPage();
        this.individualLayoutControl = new LayoutControl();
        this.rfcPanel = new PanelControl();
        this.rfcLayoutControl = new LayoutControl();
        this.rfcTextBox = new TextBox();
        this.clearRfcButton = new SimpleButton();
        this.rfcCaptionLabel = new LabelControl();
        this.rfcLayoutControlGroup = new LayoutControlGroup();
        this.rfcCaptionLayoutItem = new LayoutControlItem();
        this.rfcLeftEmptySpaceItem = new EmptySpaceItem();
        this.rfcRightEmptySpaceItem = new EmptySpaceItem();
        this.clearRfcButtonLayoutItem = new LayoutControlItem();
        this.clearRfcLeftEmptySpaceItem = new EmptySpaceItem();
        this.clearRfcRightEmptySpaceItem = new EmptySpaceItem();
        this.rfcTextBoxLayoutItem = new LayoutControlItem();
        this.individualGridControl = new GridControl();
        this.individualGridView = new GridView();
        this.individualImageCheckEdit = new RepositoryItemCheckEdit();
        this.individualCheckEdit = new RepositoryItemCheckEdit();
        this.individualFilterPanel = new PanelControl();
        this.individualEndDateEdit = new DateEdit();
        this.individualStartDateEdit = new DateEdit();
        this.individualEndDateLabel = new LabelControl();
        this.individualStartDateLabel = new LabelControl();
        this.individualSecondComboBox = new ComboBoxEdit();
        this.individualOriginComboBox = new ComboBoxEdit();
        this.individualLayoutControlGroup = new LayoutControlGroup();
        this.individualFilterLayoutItem = new LayoutControlItem();
        this.individualGridLayoutItem = new LayoutControlItem();
        this.rfcPanelLayoutItem = new LayoutControlItem();
        this.verificationInfoCaptionLabel = new LabelControl();
        this.mainLayoutControlGroup = new LayoutControlGroup();
        this.resultsTabLayoutItem = new LayoutControlItem();
        this.leftEmptySpaceItem = new EmptySpaceItem();
        this.verificationInfoCaptionLayoutItem = new LayoutControlItem();
        this.rightEmptySpaceItem = new EmptySpaceItem();
        this.verificationInfoLayoutItem = new LayoutControlItem();
        this.verificationTypeValueLayoutItem = new LayoutControlItem();
        this.verificationTypeCaptionLayoutItem = new LayoutControlItem();
        this.middleEmptySpaceItem = new EmptySpaceItem();
        this.repositoryItemCheckedComboBoxEdit = new RepositoryItemCheckedComboBoxEdit();
        this.simpleSeparator = new SimpleSeparator();
        this.investigationRibbonPageGroup = new RibbonPageGroup();
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.largeImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.mainLayoutControl)).BeginInit();
        this.mainLayoutControl.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.resultsTabControl)).BeginInit();
        this.resultsTabControl.SuspendLayout();
        this.generalTabPage.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.generalLayoutControl)).BeginInit();
        this.generalLayoutControl.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.generalGridControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalGridView)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalCheckedComboBoxEdit)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalImageCheckEdit)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalCheckEdit)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalFilterPanel)).BeginInit();
        this.generalFilterPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.generalEndDateEdit.Properties.CalendarTimeProperties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalEndDateEdit.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalStartDateEdit.Properties.CalendarTimeProperties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalStartDateEdit.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalSecondComboBox.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalFirstComboBox.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalLayoutControlGroup)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalFilterLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalGridLayoutItem)).BeginInit();
        this.individualTabPage.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.individualLayoutControl)).BeginInit();
        this.individualLayoutControl.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.rfcPanel)).BeginInit();
        this.rfcPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.rfcLayoutControl)).BeginInit();
        this.rfcLayoutControl.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.rfcLayoutControlGroup)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcCaptionLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcLeftEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcRightEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.clearRfcButtonLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.clearRfcLeftEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.clearRfcRightEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcTextBoxLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualGridControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualGridView)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualImageCheckEdit)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualCheckEdit)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualFilterPanel)).BeginInit();
        this.individualFilterPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.individualEndDateEdit.Properties.CalendarTimeProperties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualEndDateEdit.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualStartDateEdit.Properties.CalendarTimeProperties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualStartDateEdit.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualSecondComboBox.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualOriginComboBox.Properties)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualLayoutControlGroup)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualFilterLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualGridLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcPanelLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.mainLayoutControlGroup)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.resultsTabLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.leftEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationInfoCaptionLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.rightEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationInfoLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationTypeValueLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationTypeCaptionLayoutItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.middleEmptySpaceItem)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Items.AddRange(new BarItem[] {
            this.hiddenBarButtonItem1,
            this.verifyBarButtonItem,
            this.exportBarButtonItem,
            this.hiddenBarButtonItem2,
            this.sendResultBarButtonItem,
            this.digitizerBarButtonItem,
            this.hiddenBarButtonItem3,
            this.investigationStatusBarSubItem,
            this.secondProcessBarButtonItem,
            this.firstProcessBarButtonItem,
            this.acknowledgementBarButtonItem});
        this.RibbonControl.LargeImages = this.largeImageCollection;
        this.RibbonControl.MaxItemId = 27;
        this.RibbonControl.Pages.AddRange(new RibbonPage[] {
            this.mainRibbonPage});
        this.RibbonControl.Size = new Size(865, 130);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.mainLayoutControl);
        this.ClientPanel.Location = new Point(0, 130);
        this.ClientPanel.Size = new Size(865, 438);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((ImageCollectionStreamer)(resources.GetObject(LocalizedText.a(966359491))));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, LocalizedText.a(966359469));
        this.GeneralSmallImageCollection.Images.SetKeyName(1, LocalizedText.a(966359431));
        this.GeneralSmallImageCollection.Images.SetKeyName(2, LocalizedText.a(966359445));
        this.GeneralSmallImageCollection.Images.SetKeyName(3, LocalizedText.a(966359400));
        this.GeneralSmallImageCollection.Images.SetKeyName(4, LocalizedText.a(966359417));
        // 
        // mainRibbonPage
        // 
        this.mainRibbonPage.Groups.AddRange(new RibbonPageGroup[] {
            this.verificationRibbonPageGroup,
            this.processesRibbonPageGroup,
            this.investigationRibbonPageGroup,
            this.toolsRibbonPageGroup});
        this.mainRibbonPage.Name = LocalizedText.a(966342121);
        this.mainRibbonPage.Text = LocalizedText.a(966360704);
        // 
        // verificationRibbonPageGroup
        // 
        this.verificationRibbonPageGroup.ItemLinks.Add(this.verifyBarButtonItem);
        this.verificationRibbonPageGroup.ItemLinks.Add(this.hiddenBarButtonItem1);
        this.verificationRibbonPageGroup.ItemLinks.Add(this.hiddenBarButtonItem2);
        this.verificationRibbonPageGroup.ItemLinks.Add(this.sendResultBarButtonItem);
        this.verificationRibbonPageGroup.ItemLinks.Add(this.acknowledgementBarButtonItem);
        this.verificationRibbonPageGroup.Name = LocalizedText.a(966360742);
        this.verificationRibbonPageGroup.Text = LocalizedText.a(966347837);
        // 
        // verifyBarButtonItem
        // 
        this.verifyBarButtonItem.Caption = LocalizedText.a(966347837);
        this.verifyBarButtonItem.Id = 10;
        this.verifyBarButtonItem.ImageOptions.LargeImageIndex = 1;
        this.verifyBarButtonItem.Name = LocalizedText.a(966342084);
        this.verifyBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.verifyBarButtonItem.ItemClick += new ItemClickEventHandler(this.verifyBarButtonItem_ItemClick);
        // 
        // hiddenBarButtonItem1
        // 
        this.hiddenBarButtonItem1.Caption = LocalizedText.a(966353838);
        this.hiddenBarButtonItem1.Id = 9;
        this.hiddenBarButtonItem1.ImageOptions.LargeImageIndex = 0;
        this.hiddenBarButtonItem1.Name = LocalizedText.a(966354125);
        this.hiddenBarButtonItem1.RibbonStyle = RibbonItemStyles.Large;
        this.hiddenBarButtonItem1.Visibility = BarItemVisibility.Never;
        // 
        // hiddenBarButtonItem2
        // 
        this.hiddenBarButtonItem2.Caption = LocalizedText.a(966360721);
        this.hiddenBarButtonItem2.Id = 12;
        this.hiddenBarButtonItem2.ImageOptions.LargeImageIndex = 10;
        this.hiddenBarButtonItem2.Name = LocalizedText.a(966342055);
        this.hiddenBarButtonItem2.RibbonStyle = RibbonItemStyles.Large;
        this.hiddenBarButtonItem2.Visibility = BarItemVisibility.Never;
        // 
        // sendResultBarButtonItem
        // 
        this.sendResultBarButtonItem.Caption = LocalizedText.a(966353304);
        this.sendResultBarButtonItem.Id = 13;
        this.sendResultBarButtonItem.ImageOptions.LargeImageIndex = 9;
        this.sendResultBarButtonItem.Name = LocalizedText.a(966342016);
        this.sendResultBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.sendResultBarButtonItem.ItemClick += new ItemClickEventHandler(this.sendResultBarButtonItem_ItemClick);
        // 
        // acknowledgementBarButtonItem
        // 
        this.acknowledgementBarButtonItem.Caption = LocalizedText.a(966342037);
        this.acknowledgementBarButtonItem.Enabled = false;
        this.acknowledgementBarButtonItem.Id = 26;
        this.acknowledgementBarButtonItem.ImageOptions.LargeImageIndex = 7;
        this.acknowledgementBarButtonItem.Name = LocalizedText.a(966342001);
        this.acknowledgementBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.acknowledgementBarButtonItem.ItemClick += new ItemClickEventHandler(this.acknowledgementBarButtonItem_ItemClick);
        // 
        // exportBarButtonItem
        // 
        this.exportBarButtonItem.Caption = LocalizedText.a(966341960);
        this.exportBarButtonItem.Id = 11;
        this.exportBarButtonItem.ImageOptions.LargeImageIndex = 21;
        this.exportBarButtonItem.Name = LocalizedText.a(966355886);
        this.exportBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.exportBarButtonItem.ItemClick += new ItemClickEventHandler(this.exportBarButtonItem_ItemClick);
        // 
        // digitizerBarButtonItem
        // 
        this.digitizerBarButtonItem.Caption = LocalizedText.a(966341923);
        this.digitizerBarButtonItem.Id = 18;
        this.digitizerBarButtonItem.ImageOptions.LargeImageIndex = 14;
        this.digitizerBarButtonItem.Name = LocalizedText.a(966341943);
        this.digitizerBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.digitizerBarButtonItem.ItemClick += new ItemClickEventHandler(this.digitizerBarButtonItem_ItemClick);
        // 
        // hiddenBarButtonItem3
        // 
        this.hiddenBarButtonItem3.Caption = LocalizedText.a(966341912);
        this.hiddenBarButtonItem3.Id = 20;
        this.hiddenBarButtonItem3.ImageOptions.LargeImageIndex = 16;
        this.hiddenBarButtonItem3.Name = LocalizedText.a(966341869);
        this.hiddenBarButtonItem3.RibbonStyle = RibbonItemStyles.Large;
        this.hiddenBarButtonItem3.Visibility = BarItemVisibility.Never;
        // 
        // investigationStatusBarSubItem
        // 
        this.investigationStatusBarSubItem.Caption = LocalizedText.a(966341832);
        this.investigationStatusBarSubItem.Id = 23;
        this.investigationStatusBarSubItem.ImageOptions.LargeImageIndex = 13;
        this.investigationStatusBarSubItem.Name = LocalizedText.a(966341796);
        this.investigationStatusBarSubItem.RibbonStyle = RibbonItemStyles.Large;
        // 
        // largeImageCollection
        // 
        this.largeImageCollection.ImageSize = new Size(32, 32);
        this.largeImageCollection.ImageStream = ((ImageCollectionStreamer)(resources.GetObject(LocalizedText.a(966360550))));
        this.largeImageCollection.Images.SetKeyName(0, LocalizedText.a(966354051));
        this.largeImageCollection.Images.SetKeyName(1, LocalizedText.a(966341762));
        this.largeImageCollection.InsertImage(ImageResources.GetBitmapSix(), LocalizedText.a(966341781), typeof(ImageResources), 2);
        this.largeImageCollection.Images.SetKeyName(2, LocalizedText.a(966341781));
        this.largeImageCollection.Images.SetKeyName(3, LocalizedText.a(966341739));
        this.largeImageCollection.Images.SetKeyName(4, LocalizedText.a(966341750));
        this.largeImageCollection.Images.SetKeyName(5, LocalizedText.a(966341705));
        this.largeImageCollection.Images.SetKeyName(6, LocalizedText.a(966341725));
        this.largeImageCollection.Images.SetKeyName(7, LocalizedText.a(966341679));
        this.largeImageCollection.Images.SetKeyName(8, LocalizedText.a(966341632));
        this.largeImageCollection.Images.SetKeyName(9, LocalizedText.a(966341659));
        this.largeImageCollection.Images.SetKeyName(10, LocalizedText.a(966360458));
        this.largeImageCollection.Images.SetKeyName(11, LocalizedText.a(966343669));
        this.largeImageCollection.Images.SetKeyName(12, LocalizedText.a(966343633));
        this.largeImageCollection.Images.SetKeyName(13, LocalizedText.a(966343597));
        this.largeImageCollection.Images.SetKeyName(14, LocalizedText.a(966343561));
        this.largeImageCollection.Images.SetKeyName(15, LocalizedText.a(966343583));
        this.largeImageCollection.Images.SetKeyName(16, LocalizedText.a(966343541));
        this.largeImageCollection.Images.SetKeyName(17, LocalizedText.a(966343460));
        this.largeImageCollection.Images.SetKeyName(18, LocalizedText.a(966343484));
        this.largeImageCollection.Images.SetKeyName(19, LocalizedText.a(966343446));
        this.largeImageCollection.Images.SetKeyName(20, LocalizedText.a(966343397));
        this.largeImageCollection.Images.SetKeyName(21, LocalizedText.a(966343419));
        // 
        // processesRibbonPageGroup
        // 
        this.processesRibbonPageGroup.ItemLinks.Add(this.secondProcessBarButtonItem);
        this.processesRibbonPageGroup.ItemLinks.Add(this.firstProcessBarButtonItem);
        this.processesRibbonPageGroup.Name = LocalizedText.a(966352928);
        this.processesRibbonPageGroup.Text = LocalizedText.a(966343367);
        // 
        // secondProcessBarButtonItem
        // 
        this.secondProcessBarButtonItem.Caption = LocalizedText.a(966353423);
        this.secondProcessBarButtonItem.Id = 24;
        this.secondProcessBarButtonItem.ImageOptions.LargeImageIndex = 20;
        this.secondProcessBarButtonItem.Name = LocalizedText.a(966343384);
        this.secondProcessBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.secondProcessBarButtonItem.ItemClick += new ItemClickEventHandler(this.secondProcessBarButtonItem_ItemClick);
        // 
        // firstProcessBarButtonItem
        // 
        this.firstProcessBarButtonItem.Caption = LocalizedText.a(966348003);
        this.firstProcessBarButtonItem.Id = 25;
        this.firstProcessBarButtonItem.ImageOptions.LargeImageIndex = 19;
        this.firstProcessBarButtonItem.Name = LocalizedText.a(966343296);
        this.firstProcessBarButtonItem.RibbonStyle = RibbonItemStyles.Large;
        this.firstProcessBarButtonItem.ItemClick += new ItemClickEventHandler(this.firstProcessBarButtonItem_ItemClick);
        // 
        // toolsRibbonPageGroup
        // 
        this.toolsRibbonPageGroup.ItemLinks.Add(this.exportBarButtonItem);
        this.toolsRibbonPageGroup.ItemLinks.Add(this.hiddenBarButtonItem3);
        this.toolsRibbonPageGroup.Name = LocalizedText.a(966350036);
        this.toolsRibbonPageGroup.Text = LocalizedText.a(966353234);
        // 
        // mainLayoutControl
        // 
        this.mainLayoutControl.Controls.Add(this.verificationTypeCaptionLabel);
        this.mainLayoutControl.Controls.Add(this.verificationTypeValueLabel);
        this.mainLayoutControl.Controls.Add(this.verificationInfoLabel);
        this.mainLayoutControl.Controls.Add(this.resultsTabControl);
        this.mainLayoutControl.Controls.Add(this.verificationInfoCaptionLabel);
        this.mainLayoutControl.Dock = DockStyle.Fill;
        this.mainLayoutControl.Location = new Point(0, 0);
        this.mainLayoutControl.Name = LocalizedText.a(966360120);
        this.mainLayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new Rectangle(1045, 416, 650, 400);
        this.mainLayoutControl.Root = this.mainLayoutControlGroup;
        this.mainLayoutControl.Size = new Size(865, 438);
        this.mainLayoutControl.TabIndex = 0;
        this.mainLayoutControl.Text = LocalizedText.a(966360120);
        // 
        // verificationTypeCaptionLabel
        // 
        this.verificationTypeCaptionLabel.Appearance.Font = new Font(LocalizedText.a(966353673), 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        this.verificationTypeCaptionLabel.Appearance.Options.UseFont = true;
        this.verificationTypeCaptionLabel.Appearance.Options.UseTextOptions = true;
        this.verificationTypeCaptionLabel.Appearance.TextOptions.HAlignment = HorzAlignment.Far;
        this.verificationTypeCaptionLabel.ImageAlignToText = ImageAlignToText.LeftCenter;
        this.verificationTypeCaptionLabel.Location = new Point(209, 2);
        this.verificationTypeCaptionLabel.Name = LocalizedText.a(966343279);
        this.verificationTypeCaptionLabel.Size = new Size(168, 13);
        this.verificationTypeCaptionLabel.StyleController = this.mainLayoutControl;
        this.verificationTypeCaptionLabel.TabIndex = 12;
        this.verificationTypeCaptionLabel.Text = LocalizedText.a(966341356);
        // 
        // verificationTypeValueLabel
        // 
        this.verificationTypeValueLabel.Location = new Point(381, 2);
        this.verificationTypeValueLabel.Name = LocalizedText.a(966343235);
        this.verificationTypeValueLabel.Size = new Size(148, 13);
        this.verificationTypeValueLabel.StyleController = this.mainLayoutControl;
        this.verificationTypeValueLabel.TabIndex = 11;
        // 
        // verificationInfoLabel
        // 
        this.verificationInfoLabel.Location = new Point(663, 2);
        this.verificationInfoLabel.Name = LocalizedText.a(966343260);
        this.verificationInfoLabel.Size = new Size(169, 13);
        this.verificationInfoLabel.StyleController = this.mainLayoutControl;
        this.verificationInfoLabel.TabIndex = 10;
        // 
        // resultsTabControl
        // 
        this.resultsTabControl.Location = new Point(2, 19);
        this.resultsTabControl.Name = LocalizedText.a(966343169);
        this.resultsTabControl.SelectedTabPage = this.generalTabPage;
        this.resultsTabControl.Size = new Size(861, 417);
        this.resultsTabControl.TabIndex = 4;
        this.resultsTabControl.TabPages.AddRange(new XtraTabPage[] {
            this.generalTabPage,
            this.individualTabPage});
        // 
        // generalTabPage
        // 
        this.generalTabPage.Controls.Add(this.generalLayoutControl);
        this.generalTabPage.Name = LocalizedText.a(966343188);
        this.generalTabPage.Size = new Size(855, 389);
        this.generalTabPage.Text = LocalizedText.a(966344828);
        // 
        // generalLayoutControl
        // 
        this.generalLayoutControl.Controls.Add(this.generalGridControl);
        this.generalLayoutControl.Controls.Add(this.generalFilterPanel);
        this.generalLayoutControl.Dock = DockStyle.Fill;
        this.generalLayoutControl.Location = new Point(0, 0);
        this.generalLayoutControl.Name = LocalizedText.a(966346438);
        this.generalLayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new Rectangle(847, 571, 650, 400);
        this.generalLayoutControl.Root = this.generalLayoutControlGroup;
        this.generalLayoutControl.Size = new Size(855, 389);
        this.generalLayoutControl.TabIndex = 0;
        this.generalLayoutControl.Text = LocalizedText.a(966346438);
        // 
        // generalGridControl
        // 
        this.generalGridControl.Location = new Point(2, 37);
        this.generalGridControl.MainView = this.generalGridView;
        this.generalGridControl.MenuManager = this.RibbonControl;
        this.generalGridControl.Name = LocalizedText.a(966343155);
        this.generalGridControl.RepositoryItems.AddRange(new RepositoryItem[] {
            this.generalCheckedComboBoxEdit,
            this.generalImageCheckEdit,
            this.generalCheckEdit});
        this.generalGridControl.Size = new Size(851, 350);
        this.generalGridControl.TabIndex = 5;
        this.generalGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.generalGridView});
        // 
        // generalGridView
        // 
        this.generalGridView.GridControl = this.generalGridControl;
        this.generalGridView.Name = LocalizedText.a(966343114);
        this.generalGridView.OptionsBehavior.Editable = false;
        this.generalGridView.OptionsFind.AlwaysVisible = true;
        this.generalGridView.OptionsPrint.AutoWidth = false;
        this.generalGridView.OptionsView.ColumnAutoWidth = false;
        this.generalGridView.OptionsView.ShowFooter = true;
        // 
        // generalCheckedComboBoxEdit
        // 
        this.generalCheckedComboBoxEdit.Name = LocalizedText.a(966343132);
        // 
        // generalImageCheckEdit
        // 
        this.generalImageCheckEdit.AutoHeight = false;
        this.generalImageCheckEdit.CheckStyle = CheckStyles.UserDefined;
        this.generalImageCheckEdit.ImageOptions.ImageChecked = ImageResources.GetBitmapFour();
        this.generalImageCheckEdit.ImageOptions.ImageGrayed = ImageResources.GetBitmapThree();
        this.generalImageCheckEdit.ImageOptions.ImageUnchecked = ImageResources.GetBitmapThree();
        this.generalImageCheckEdit.Name = LocalizedText.a(966343052);
        // 
        // generalCheckEdit
        // 
        this.generalCheckEdit.AutoHeight = false;
        this.generalCheckEdit.Name = LocalizedText.a(966343037);
        // 
        // generalFilterPanel
        // 
        this.generalFilterPanel.Controls.Add(this.generalEndDateEdit);
        this.generalFilterPanel.Controls.Add(this.generalStartDateEdit);
        this.generalFilterPanel.Controls.Add(this.generalEndDateLabel);
        this.generalFilterPanel.Controls.Add(this.generalStartDateLabel);
        this.generalFilterPanel.Controls.Add(this.generalSecondComboBox);
        this.generalFilterPanel.Controls.Add(this.generalFirstComboBox);
        this.generalFilterPanel.Location = new Point(2, 2);
        this.generalFilterPanel.Name = LocalizedText.a(966353745);
        this.generalFilterPanel.Size = new Size(851, 31);
        this.generalFilterPanel.TabIndex = 4;
        this.generalFilterPanel.Visible = false;
        // 
        // generalEndDateEdit
        // 
        this.generalEndDateEdit.EditValue = null;
        this.generalEndDateEdit.Location = new Point(600, 5);
        this.generalEndDateEdit.Name = LocalizedText.a(966342954);
        this.generalEndDateEdit.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.generalEndDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.generalEndDateEdit.Size = new Size(153, 20);
        this.generalEndDateEdit.TabIndex = 3;
        // 
        // generalStartDateEdit
        // 
        this.generalStartDateEdit.EditValue = null;
        this.generalStartDateEdit.Location = new Point(377, 5);
        this.generalStartDateEdit.MenuManager = this.RibbonControl;
        this.generalStartDateEdit.Name = LocalizedText.a(966342970);
        this.generalStartDateEdit.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.generalStartDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.generalStartDateEdit.Size = new Size(153, 20);
        this.generalStartDateEdit.TabIndex = 3;
        // 
        // generalEndDateLabel
        // 
        this.generalEndDateLabel.Location = new Point(536, 8);
        this.generalEndDateLabel.Name = LocalizedText.a(966348753);
        this.generalEndDateLabel.Size = new Size(58, 13);
        this.generalEndDateLabel.TabIndex = 2;
        this.generalEndDateLabel.Text = LocalizedText.a(966342922);
        // 
        // generalStartDateLabel
        // 
        this.generalStartDateLabel.Location = new Point(308, 8);
        this.generalStartDateLabel.Name = LocalizedText.a(966346457);
        this.generalStartDateLabel.Size = new Size(63, 13);
        this.generalStartDateLabel.TabIndex = 2;
        this.generalStartDateLabel.Text = LocalizedText.a(966342943);
        // 
        // generalSecondComboBox
        // 
        this.generalSecondComboBox.Location = new Point(152, 5);
        this.generalSecondComboBox.MenuManager = this.RibbonControl;
        this.generalSecondComboBox.Name = LocalizedText.a(966342898);
        this.generalSecondComboBox.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.generalSecondComboBox.Size = new Size(150, 20);
        this.generalSecondComboBox.TabIndex = 1;
        // 
        // generalFirstComboBox
        // 
        this.generalFirstComboBox.Location = new Point(7, 5);
        this.generalFirstComboBox.MenuManager = this.RibbonControl;
        this.generalFirstComboBox.Name = LocalizedText.a(966342854);
        this.generalFirstComboBox.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.generalFirstComboBox.Size = new Size(139, 20);
        this.generalFirstComboBox.TabIndex = 0;
        // 
        // generalLayoutControlGroup
        // 
        this.generalLayoutControlGroup.EnableIndentsWithoutBorders = DefaultBoolean.True;
        this.generalLayoutControlGroup.GroupBordersVisible = false;
        this.generalLayoutControlGroup.Items.AddRange(new BaseLayoutItem[] {
            this.generalFilterLayoutItem,
            this.generalGridLayoutItem});
        this.generalLayoutControlGroup.Name = LocalizedText.a(966353701);
        this.generalLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
        this.generalLayoutControlGroup.Size = new Size(855, 389);
        this.generalLayoutControlGroup.TextVisible = false;
        // 
        // generalFilterLayoutItem
        // 
        this.generalFilterLayoutItem.Control = this.generalFilterPanel;
        this.generalFilterLayoutItem.Location = new Point(0, 0);
        this.generalFilterLayoutItem.MaxSize = new Size(0, 35);
        this.generalFilterLayoutItem.MinSize = new Size(5, 35);
        this.generalFilterLayoutItem.Name = LocalizedText.a(966353684);
        this.generalFilterLayoutItem.Size = new Size(855, 35);
        this.generalFilterLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.generalFilterLayoutItem.TextSize = new Size(0, 0);
        this.generalFilterLayoutItem.TextVisible = false;
        this.generalFilterLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.OnlyInCustomization;
        // 
        // generalGridLayoutItem
        // 
        this.generalGridLayoutItem.Control = this.generalGridControl;
        this.generalGridLayoutItem.Location = new Point(0, 35);
        this.generalGridLayoutItem.Name = LocalizedText.a(966353600);
        this.generalGridLayoutItem.Size = new Size(855, 354);
        this.generalGridLayoutItem.TextSize = new Size(0, 0);
        this.generalGridLayoutItem.TextVisible = false;
        // 
        // individualTabPage
        // 
        this.individualTabPage.Controls.Add(this.individualLayoutControl);
        this.individualTabPage.Name = LocalizedText.a(966342874);
        this.individualTabPage.Size = new Size(780, 389);
        this.individualTabPage.Text = LocalizedText.a(966342838);
        // 
        // individualLayoutControl
        // 
        this.individualLayoutControl.Controls.Add(this.rfcPanel);
        this.individualLayoutControl.Controls.Add(this.individualGridControl);
        this.individualLayoutControl.Controls.Add(this.individualFilterPanel);
        this.individualLayoutControl.Dock = DockStyle.Fill;
        this.individualLayoutControl.Location = new Point(0, 0);
        this.individualLayoutControl.Name = LocalizedText.a(966342789);
        this.individualLayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new Rectangle(1038, 308, 650, 400);
        this.individualLayoutControl.Root = this.individualLayoutControlGroup;
        this.individualLayoutControl.Size = new Size(780, 389);
        this.individualLayoutControl.TabIndex = 0;
        this.individualLayoutControl.Text = LocalizedText.a(966342789);
        // 
        // rfcPanel
        // 
        this.rfcPanel.Controls.Add(this.rfcLayoutControl);
        this.rfcPanel.Location = new Point(2, 37);
        this.rfcPanel.Name = LocalizedText.a(966342808);
        this.rfcPanel.Size = new Size(200, 350);
        this.rfcPanel.TabIndex = 6;
        // 
        // rfcLayoutControl
        // 
        this.rfcLayoutControl.Controls.Add(this.rfcTextBox);
        this.rfcLayoutControl.Controls.Add(this.clearRfcButton);
        this.rfcLayoutControl.Controls.Add(this.rfcCaptionLabel);
        this.rfcLayoutControl.Dock = DockStyle.Fill;
        this.rfcLayoutControl.Location = new Point(2, 2);
        this.rfcLayoutControl.Name = LocalizedText.a(966342764);
        this.rfcLayoutControl.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new Rectangle(1012, 381, 650, 400);
        this.rfcLayoutControl.Root = this.rfcLayoutControlGroup;
        this.rfcLayoutControl.Size = new Size(196, 346);
        this.rfcLayoutControl.TabIndex = 0;
        this.rfcLayoutControl.Text = LocalizedText.a(966342764);
        // 
        // rfcTextBox
        // 
        this.rfcTextBox.Location = new Point(7, 50);
        this.rfcTextBox.MaxLength = 16000000;
        this.rfcTextBox.Multiline = true;
        this.rfcTextBox.Name = LocalizedText.a(966342727);
        this.rfcTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both;
        this.rfcTextBox.Size = new Size(182, 289);
        this.rfcTextBox.TabIndex = 6;
        // 
        // clearRfcButton
        // 
        this.clearRfcButton.Location = new Point(33, 24);
        this.clearRfcButton.Name = LocalizedText.a(966342741);
        this.clearRfcButton.Size = new Size(134, 22);
        this.clearRfcButton.StyleController = this.rfcLayoutControl;
        this.clearRfcButton.TabIndex = 5;
        this.clearRfcButton.Text = LocalizedText.a(966342707);
        this.clearRfcButton.Click += new EventHandler(this.clearRfcButton_Click);
        // 
        // rfcCaptionLabel
        // 
        this.rfcCaptionLabel.Appearance.Font = new Font(LocalizedText.a(966353673), 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        this.rfcCaptionLabel.Appearance.Options.UseFont = true;
        this.rfcCaptionLabel.Location = new Point(59, 7);
        this.rfcCaptionLabel.Name = LocalizedText.a(966342717);
        this.rfcCaptionLabel.Size = new Size(74, 13);
        this.rfcCaptionLabel.StyleController = this.rfcLayoutControl;
        this.rfcCaptionLabel.TabIndex = 4;
        this.rfcCaptionLabel.Text = LocalizedText.a(966342673);
        // 
        // rfcLayoutControlGroup
        // 
        this.rfcLayoutControlGroup.EnableIndentsWithoutBorders = DefaultBoolean.True;
        this.rfcLayoutControlGroup.GroupBordersVisible = false;
        this.rfcLayoutControlGroup.Items.AddRange(new BaseLayoutItem[] {
            this.rfcCaptionLayoutItem,
            this.rfcLeftEmptySpaceItem,
            this.rfcRightEmptySpaceItem,
            this.clearRfcButtonLayoutItem,
            this.clearRfcLeftEmptySpaceItem,
            this.clearRfcRightEmptySpaceItem,
            this.rfcTextBoxLayoutItem});
        this.rfcLayoutControlGroup.Name = LocalizedText.a(966353701);
        this.rfcLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5);
        this.rfcLayoutControlGroup.Size = new Size(196, 346);
        this.rfcLayoutControlGroup.TextVisible = false;
        // 
        // rfcCaptionLayoutItem
        // 
        this.rfcCaptionLayoutItem.Control = this.rfcCaptionLabel;
        this.rfcCaptionLayoutItem.Location = new Point(52, 0);
        this.rfcCaptionLayoutItem.MaxSize = new Size(78, 17);
        this.rfcCaptionLayoutItem.MinSize = new Size(78, 17);
        this.rfcCaptionLayoutItem.Name = LocalizedText.a(966348680);
        this.rfcCaptionLayoutItem.Size = new Size(78, 17);
        this.rfcCaptionLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.rfcCaptionLayoutItem.TextSize = new Size(0, 0);
        this.rfcCaptionLayoutItem.TextVisible = false;
        // 
        // rfcLeftEmptySpaceItem
        // 
        this.rfcLeftEmptySpaceItem.AllowHotTrack = false;
        this.rfcLeftEmptySpaceItem.Location = new Point(0, 0);
        this.rfcLeftEmptySpaceItem.MaxSize = new Size(52, 17);
        this.rfcLeftEmptySpaceItem.MinSize = new Size(52, 17);
        this.rfcLeftEmptySpaceItem.Name = LocalizedText.a(966353566);
        this.rfcLeftEmptySpaceItem.Size = new Size(52, 17);
        this.rfcLeftEmptySpaceItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.rfcLeftEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // rfcRightEmptySpaceItem
        // 
        this.rfcRightEmptySpaceItem.AllowHotTrack = false;
        this.rfcRightEmptySpaceItem.Location = new Point(130, 0);
        this.rfcRightEmptySpaceItem.MaxSize = new Size(56, 17);
        this.rfcRightEmptySpaceItem.MinSize = new Size(56, 17);
        this.rfcRightEmptySpaceItem.Name = LocalizedText.a(966344677);
        this.rfcRightEmptySpaceItem.Size = new Size(56, 17);
        this.rfcRightEmptySpaceItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.rfcRightEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // clearRfcButtonLayoutItem
        // 
        this.clearRfcButtonLayoutItem.Control = this.clearRfcButton;
        this.clearRfcButtonLayoutItem.Location = new Point(26, 17);
        this.clearRfcButtonLayoutItem.MaxSize = new Size(138, 26);
        this.clearRfcButtonLayoutItem.MinSize = new Size(138, 26);
        this.clearRfcButtonLayoutItem.Name = LocalizedText.a(966348588);
        this.clearRfcButtonLayoutItem.Size = new Size(138, 26);
        this.clearRfcButtonLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.clearRfcButtonLayoutItem.TextSize = new Size(0, 0);
        this.clearRfcButtonLayoutItem.TextVisible = false;
        // 
        // clearRfcLeftEmptySpaceItem
        // 
        this.clearRfcLeftEmptySpaceItem.AllowHotTrack = false;
        this.clearRfcLeftEmptySpaceItem.Location = new Point(0, 17);
        this.clearRfcLeftEmptySpaceItem.MaxSize = new Size(26, 26);
        this.clearRfcLeftEmptySpaceItem.MinSize = new Size(26, 26);
        this.clearRfcLeftEmptySpaceItem.Name = LocalizedText.a(966344703);
        this.clearRfcLeftEmptySpaceItem.Size = new Size(26, 26);
        this.clearRfcLeftEmptySpaceItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.clearRfcLeftEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // clearRfcRightEmptySpaceItem
        // 
        this.clearRfcRightEmptySpaceItem.AllowHotTrack = false;
        this.clearRfcRightEmptySpaceItem.Location = new Point(164, 17);
        this.clearRfcRightEmptySpaceItem.MaxSize = new Size(22, 26);
        this.clearRfcRightEmptySpaceItem.MinSize = new Size(22, 26);
        this.clearRfcRightEmptySpaceItem.Name = LocalizedText.a(966344657);
        this.clearRfcRightEmptySpaceItem.Size = new Size(22, 26);
        this.clearRfcRightEmptySpaceItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.clearRfcRightEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // rfcTextBoxLayoutItem
        // 
        this.rfcTextBoxLayoutItem.Control = this.rfcTextBox;
        this.rfcTextBoxLayoutItem.Location = new Point(0, 43);
        this.rfcTextBoxLayoutItem.MaxSize = new Size(186, 0);
        this.rfcTextBoxLayoutItem.MinSize = new Size(186, 24);
        this.rfcTextBoxLayoutItem.Name = LocalizedText.a(966348435);
        this.rfcTextBoxLayoutItem.Size = new Size(186, 293);
        this.rfcTextBoxLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.rfcTextBoxLayoutItem.TextSize = new Size(0, 0);
        this.rfcTextBoxLayoutItem.TextVisible = false;
        // 
        // individualGridControl
        // 
        this.individualGridControl.Location = new Point(206, 37);
        this.individualGridControl.MainView = this.individualGridView;
        this.individualGridControl.MenuManager = this.RibbonControl;
        this.individualGridControl.Name = LocalizedText.a(966344619);
        this.individualGridControl.RepositoryItems.AddRange(new RepositoryItem[] {
            this.individualImageCheckEdit,
            this.individualCheckEdit});
        this.individualGridControl.Size = new Size(572, 350);
        this.individualGridControl.TabIndex = 5;
        this.individualGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.individualGridView});
        // 
        // individualGridView
        // 
        this.individualGridView.GridControl = this.individualGridControl;
        this.individualGridView.Name = LocalizedText.a(966344583);
        this.individualGridView.OptionsBehavior.Editable = false;
        this.individualGridView.OptionsFind.AlwaysVisible = true;
        this.individualGridView.OptionsPrint.AutoWidth = false;
        this.individualGridView.OptionsView.ColumnAutoWidth = false;
        this.individualGridView.OptionsView.ShowFooter = true;
        // 
        // individualImageCheckEdit
        // 
        this.individualImageCheckEdit.AutoHeight = false;
        this.individualImageCheckEdit.CheckStyle = CheckStyles.UserDefined;
        this.individualImageCheckEdit.ImageOptions.ImageChecked = ImageResources.GetBitmapFour();
        this.individualImageCheckEdit.ImageOptions.ImageGrayed = ImageResources.GetBitmapThree();
        this.individualImageCheckEdit.ImageOptions.ImageUnchecked = ImageResources.GetBitmapThree();
        this.individualImageCheckEdit.Name = LocalizedText.a(966344606);
        // 
        // individualCheckEdit
        // 
        this.individualCheckEdit.AutoHeight = false;
        this.individualCheckEdit.Name = LocalizedText.a(966344527);
        // 
        // individualFilterPanel
        // 
        this.individualFilterPanel.Controls.Add(this.individualEndDateEdit);
        this.individualFilterPanel.Controls.Add(this.individualStartDateEdit);
        this.individualFilterPanel.Controls.Add(this.individualEndDateLabel);
        this.individualFilterPanel.Controls.Add(this.individualStartDateLabel);
        this.individualFilterPanel.Controls.Add(this.individualSecondComboBox);
        this.individualFilterPanel.Controls.Add(this.individualOriginComboBox);
        this.individualFilterPanel.Location = new Point(2, 2);
        this.individualFilterPanel.Name = LocalizedText.a(966344505);
        this.individualFilterPanel.Size = new Size(776, 31);
        this.individualFilterPanel.TabIndex = 4;
        this.individualFilterPanel.Visible = false;
        // 
        // individualEndDateEdit
        // 
        this.individualEndDateEdit.EditValue = null;
        this.individualEndDateEdit.Location = new Point(675, 5);
        this.individualEndDateEdit.Name = LocalizedText.a(966344461);
        this.individualEndDateEdit.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.individualEndDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.individualEndDateEdit.Size = new Size(153, 20);
        this.individualEndDateEdit.TabIndex = 8;
        // 
        // individualStartDateEdit
        // 
        this.individualStartDateEdit.EditValue = null;
        this.individualStartDateEdit.Location = new Point(452, 5);
        this.individualStartDateEdit.MenuManager = this.RibbonControl;
        this.individualStartDateEdit.Name = LocalizedText.a(966344477);
        this.individualStartDateEdit.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.individualStartDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.individualStartDateEdit.Size = new Size(153, 20);
        this.individualStartDateEdit.TabIndex = 9;
        // 
        // individualEndDateLabel
        // 
        this.individualEndDateLabel.Location = new Point(611, 8);
        this.individualEndDateLabel.Name = LocalizedText.a(966344429);
        this.individualEndDateLabel.Size = new Size(58, 13);
        this.individualEndDateLabel.TabIndex = 6;
        this.individualEndDateLabel.Text = LocalizedText.a(966342922);
        // 
        // individualStartDateLabel
        // 
        this.individualStartDateLabel.Location = new Point(383, 8);
        this.individualStartDateLabel.Name = LocalizedText.a(966346788);
        this.individualStartDateLabel.Size = new Size(63, 13);
        this.individualStartDateLabel.TabIndex = 7;
        this.individualStartDateLabel.Text = LocalizedText.a(966342943);
        // 
        // individualSecondComboBox
        // 
        this.individualSecondComboBox.Location = new Point(184, 5);
        this.individualSecondComboBox.MenuManager = this.RibbonControl;
        this.individualSecondComboBox.Name = LocalizedText.a(966344385);
        this.individualSecondComboBox.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.individualSecondComboBox.Size = new Size(171, 20);
        this.individualSecondComboBox.TabIndex = 5;
        // 
        // individualOriginComboBox
        // 
        this.individualOriginComboBox.Location = new Point(7, 5);
        this.individualOriginComboBox.MenuManager = this.RibbonControl;
        this.individualOriginComboBox.Name = LocalizedText.a(966344405);
        this.individualOriginComboBox.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.individualOriginComboBox.Properties.Items.AddRange(new object[] {
            LocalizedText.a(966344378),
            LocalizedText.a(966358729),
            LocalizedText.a(966350120)});
        this.individualOriginComboBox.Properties.TextEditStyle = TextEditStyles.DisableTextEditor;
        this.individualOriginComboBox.Size = new Size(171, 20);
        this.individualOriginComboBox.TabIndex = 4;
        // 
        // individualLayoutControlGroup
        // 
        this.individualLayoutControlGroup.EnableIndentsWithoutBorders = DefaultBoolean.True;
        this.individualLayoutControlGroup.GroupBordersVisible = false;
        this.individualLayoutControlGroup.Items.AddRange(new BaseLayoutItem[] {
            this.individualFilterLayoutItem,
            this.individualGridLayoutItem,
            this.rfcPanelLayoutItem});
        this.individualLayoutControlGroup.Name = LocalizedText.a(966353701);
        this.individualLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
        this.individualLayoutControlGroup.Size = new Size(780, 389);
        this.individualLayoutControlGroup.TextVisible = false;
        // 
        // individualFilterLayoutItem
        // 
        this.individualFilterLayoutItem.Control = this.individualFilterPanel;
        this.individualFilterLayoutItem.Location = new Point(0, 0);
        this.individualFilterLayoutItem.MaxSize = new Size(0, 35);
        this.individualFilterLayoutItem.MinSize = new Size(5, 35);
        this.individualFilterLayoutItem.Name = LocalizedText.a(966353576);
        this.individualFilterLayoutItem.Size = new Size(780, 35);
        this.individualFilterLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.individualFilterLayoutItem.TextSize = new Size(0, 0);
        this.individualFilterLayoutItem.TextVisible = false;
        this.individualFilterLayoutItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.OnlyInCustomization;
        // 
        // individualGridLayoutItem
        // 
        this.individualGridLayoutItem.Control = this.individualGridControl;
        this.individualGridLayoutItem.Location = new Point(204, 35);
        this.individualGridLayoutItem.Name = LocalizedText.a(966353543);
        this.individualGridLayoutItem.Size = new Size(576, 354);
        this.individualGridLayoutItem.TextSize = new Size(0, 0);
        this.individualGridLayoutItem.TextVisible = false;
        // 
        // rfcPanelLayoutItem
        // 
        this.rfcPanelLayoutItem.Control = this.rfcPanel;
        this.rfcPanelLayoutItem.Location = new Point(0, 35);
        this.rfcPanelLayoutItem.MaxSize = new Size(204, 0);
        this.rfcPanelLayoutItem.MinSize = new Size(204, 5);
        this.rfcPanelLayoutItem.Name = LocalizedText.a(966353520);
        this.rfcPanelLayoutItem.Size = new Size(204, 354);
        this.rfcPanelLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.rfcPanelLayoutItem.TextSize = new Size(0, 0);
        this.rfcPanelLayoutItem.TextVisible = false;
        // 
        // verificationInfoCaptionLabel
        // 
        this.verificationInfoCaptionLabel.Appearance.Font = new Font(LocalizedText.a(966353673), 8.25F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
        this.verificationInfoCaptionLabel.Appearance.Options.UseFont = true;
        this.verificationInfoCaptionLabel.Location = new Point(551, 2);
        this.verificationInfoCaptionLabel.Name = LocalizedText.a(966347568);
        this.verificationInfoCaptionLabel.Size = new Size(108, 13);
        this.verificationInfoCaptionLabel.StyleController = this.mainLayoutControl;
        this.verificationInfoCaptionLabel.TabIndex = 9;
        this.verificationInfoCaptionLabel.Text = LocalizedText.a(966344326);
        // 
        // mainLayoutControlGroup
        // 
        this.mainLayoutControlGroup.EnableIndentsWithoutBorders = DefaultBoolean.True;
        this.mainLayoutControlGroup.GroupBordersVisible = false;
        this.mainLayoutControlGroup.Items.AddRange(new BaseLayoutItem[] {
            this.resultsTabLayoutItem,
            this.leftEmptySpaceItem,
            this.verificationInfoCaptionLayoutItem,
            this.rightEmptySpaceItem,
            this.verificationInfoLayoutItem,
            this.verificationTypeValueLayoutItem,
            this.verificationTypeCaptionLayoutItem,
            this.middleEmptySpaceItem});
        this.mainLayoutControlGroup.Name = LocalizedText.a(966353701);
        this.mainLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
        this.mainLayoutControlGroup.Size = new Size(865, 438);
        this.mainLayoutControlGroup.TextVisible = false;
        // 
        // resultsTabLayoutItem
        // 
        this.resultsTabLayoutItem.Control = this.resultsTabControl;
        this.resultsTabLayoutItem.Location = new Point(0, 17);
        this.resultsTabLayoutItem.Name = LocalizedText.a(966353714);
        this.resultsTabLayoutItem.Size = new Size(865, 421);
        this.resultsTabLayoutItem.TextSize = new Size(0, 0);
        this.resultsTabLayoutItem.TextVisible = false;
        // 
        // leftEmptySpaceItem
        // 
        this.leftEmptySpaceItem.AllowHotTrack = false;
        this.leftEmptySpaceItem.Location = new Point(0, 0);
        this.leftEmptySpaceItem.Name = LocalizedText.a(966344291);
        this.leftEmptySpaceItem.Size = new Size(241, 17);
        this.leftEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // verificationInfoCaptionLayoutItem
        // 
        this.verificationInfoCaptionLayoutItem.Control = this.verificationInfoCaptionLabel;
        this.verificationInfoCaptionLayoutItem.Location = new Point(549, 0);
        this.verificationInfoCaptionLayoutItem.Name = LocalizedText.a(966348481);
        this.verificationInfoCaptionLayoutItem.Size = new Size(112, 17);
        this.verificationInfoCaptionLayoutItem.TextSize = new Size(0, 0);
        this.verificationInfoCaptionLayoutItem.TextVisible = false;
        // 
        // rightEmptySpaceItem
        // 
        this.rightEmptySpaceItem.AllowHotTrack = false;
        this.rightEmptySpaceItem.Location = new Point(978, 0);
        this.rightEmptySpaceItem.MaxSize = new Size(31, 17);
        this.rightEmptySpaceItem.MinSize = new Size(31, 17);
        this.rightEmptySpaceItem.Name = LocalizedText.a(966344309);
        this.rightEmptySpaceItem.Size = new Size(31, 17);
        this.rightEmptySpaceItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.rightEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // verificationInfoLayoutItem
        // 
        this.verificationInfoLayoutItem.Control = this.verificationInfoLabel;
        this.verificationInfoLayoutItem.Location = new Point(661, 0);
        this.verificationInfoLayoutItem.Name = LocalizedText.a(966348555);
        this.verificationInfoLayoutItem.Size = new Size(173, 17);
        this.verificationInfoLayoutItem.TextSize = new Size(0, 0);
        this.verificationInfoLayoutItem.TextVisible = false;
        // 
        // verificationTypeValueLayoutItem
        // 
        this.verificationTypeValueLayoutItem.Control = this.verificationTypeValueLabel;
        this.verificationTypeValueLayoutItem.Location = new Point(379, 0);
        this.verificationTypeValueLayoutItem.MaxSize = new Size(152, 17);
        this.verificationTypeValueLayoutItem.MinSize = new Size(152, 17);
        this.verificationTypeValueLayoutItem.Name = LocalizedText.a(966348511);
        this.verificationTypeValueLayoutItem.Size = new Size(152, 17);
        this.verificationTypeValueLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.verificationTypeValueLayoutItem.TextSize = new Size(0, 0);
        this.verificationTypeValueLayoutItem.TextVisible = false;
        // 
        // verificationTypeCaptionLayoutItem
        // 
        this.verificationTypeCaptionLayoutItem.Control = this.verificationTypeCaptionLabel;
        this.verificationTypeCaptionLayoutItem.Location = new Point(207, 0);
        this.verificationTypeCaptionLayoutItem.MaxSize = new Size(172, 17);
        this.verificationTypeCaptionLayoutItem.MinSize = new Size(172, 17);
        this.verificationTypeCaptionLayoutItem.Name = LocalizedText.a(966348469);
        this.verificationTypeCaptionLayoutItem.Size = new Size(172, 17);
        this.verificationTypeCaptionLayoutItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.verificationTypeCaptionLayoutItem.TextSize = new Size(0, 0);
        this.verificationTypeCaptionLayoutItem.TextVisible = false;
        // 
        // middleEmptySpaceItem
        // 
        this.middleEmptySpaceItem.AllowHotTrack = false;
        this.middleEmptySpaceItem.Location = new Point(565, 0);
        this.middleEmptySpaceItem.MaxSize = new Size(18, 0);
        this.middleEmptySpaceItem.MinSize = new Size(18, 10);
        this.middleEmptySpaceItem.Name = LocalizedText.a(966348394);
        this.middleEmptySpaceItem.Size = new Size(18, 17);
        this.middleEmptySpaceItem.SizeConstraintsType = SizeConstraintsType.Custom;
        this.middleEmptySpaceItem.TextSize = new Size(0, 0);
        // 
        // repositoryItemCheckedComboBoxEdit
        // 
        this.repositoryItemCheckedComboBoxEdit.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
        this.repositoryItemCheckedComboBoxEdit.Name = LocalizedText.a(966344271);
        // 
        // simpleSeparator
        // 
        this.simpleSeparator.AllowHotTrack = false;
        this.simpleSeparator.Location = new Point(0, 46);
        this.simpleSeparator.Name = LocalizedText.a(966344249);
        this.simpleSeparator.Size = new Size(865, 2);
        // 
        // investigationRibbonPageGroup
        // 
        this.investigationRibbonPageGroup.ItemLinks.Add(this.digitizerBarButtonItem);
        this.investigationRibbonPageGroup.ItemLinks.Add(this.investigationStatusBarSubItem);
        this.investigationRibbonPageGroup.Name = LocalizedText.a(966344210);
        this.investigationRibbonPageGroup.Text = LocalizedText.a(966341242);
        // 
        // BlackListVerificationForm
        // 
        this.AutoScaleDimensions = new SizeF(6F, 13F);
        this.AutoScaleMode = AutoScaleMode.Font;
        this.ClientSize = new Size(865, 599);
        this.Name = LocalizedText.a(966344169);
        this.Text = string.Empty;
        this.Load += new EventHandler(this.BlackListVerificationForm_Load);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.largeImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.mainLayoutControl)).EndInit();
        this.mainLayoutControl.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.resultsTabControl)).EndInit();
        this.resultsTabControl.ResumeLayout(false);
        this.generalTabPage.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.generalLayoutControl)).EndInit();
        this.generalLayoutControl.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.generalGridControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalGridView)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalCheckedComboBoxEdit)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalImageCheckEdit)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalCheckEdit)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalFilterPanel)).EndInit();
        this.generalFilterPanel.ResumeLayout(false);
        this.generalFilterPanel.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)(this.generalEndDateEdit.Properties.CalendarTimeProperties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalEndDateEdit.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalStartDateEdit.Properties.CalendarTimeProperties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalStartDateEdit.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalSecondComboBox.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalFirstComboBox.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalLayoutControlGroup)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalFilterLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.generalGridLayoutItem)).EndInit();
        this.individualTabPage.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.individualLayoutControl)).EndInit();
        this.individualLayoutControl.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.rfcPanel)).EndInit();
        this.rfcPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.rfcLayoutControl)).EndInit();
        this.rfcLayoutControl.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.rfcLayoutControlGroup)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcCaptionLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcLeftEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcRightEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.clearRfcButtonLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.clearRfcLeftEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.clearRfcRightEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcTextBoxLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualGridControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualGridView)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualImageCheckEdit)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualCheckEdit)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualFilterPanel)).EndInit();
        this.individualFilterPanel.ResumeLayout(false);
        this.individualFilterPanel.PerformLayout();
        ((System.ComponentModel.ISupportInitialize)(this.individualEndDateEdit.Properties.CalendarTimeProperties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualEndDateEdit.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualStartDateEdit.Properties.CalendarTimeProperties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualStartDateEdit.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualSecondComboBox.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualOriginComboBox.Properties)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualLayoutControlGroup)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualFilterLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.individualGridLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.rfcPanelLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.mainLayoutControlGroup)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.resultsTabLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.leftEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationInfoCaptionLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.rightEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationInfoLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationTypeValueLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.verificationTypeCaptionLayoutItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.middleEmptySpaceItem)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckedComboBoxEdit)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
    #endregion
}
