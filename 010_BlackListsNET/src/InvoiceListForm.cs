/*
 * Lists invoices in a DevExpress grid with a nested "Details" level and runs XML and PDF
 * downloads, a PDF view and an Excel export on the selected rows. The three setters must be called
 * before the form loads, because Form1_Load passes their values to ComprobantesBAL.StartForm. The
 * BAL then reports progress through OnCallback, which CallBackAsync turns into splash updates,
 * grid binding and messages. Each long-running button sets a sequence flag before its BAL call.
 * The callback reads that flag to disable the button and later re-enable it, so the flags are the
 * state the handlers and the callback share.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Comprobantes;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using static LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_Enums_Info;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using Core = LORVAVEX.MINETRA.Satelites.BlackListsNET.Core;

public sealed partial class InvoiceListForm : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
{
    #region Fields

    /// <summary>
    /// Direction value that selects eCFDDirection.Customer in the PDF calls; any other direction,
    /// null included, selects Supplier.
    /// </summary>
    private const string CustomerDirection = "CUSTOMER_DIRECTION";

    /// <summary>
    /// Splash shown at the PreLoadingInvoicesInGridControl step and hidden only at
    /// OpenFileforMoreInvoiceFields; it stays null until Form1_Load runs.
    /// </summary>
    private CTRL_LoadingSplash m_ProgressControl;
    /// <summary>
    /// Check-box selector on the main view; every action reads the selection from it, and each
    /// handler treats null, as before Load, like an empty selection.
    /// </summary>
    private LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector m_GridRowSelector;
    /// <summary>
    /// Selector for the detail-level view; it is created on load, and the handlers shown here only
    /// read the main selector.
    /// </summary>
    private LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector m_GridRowSelector_Detail;

    //Define en secuencia para lanzar acciones automáticas después de realizadas las acciones seleccionadas
    private bool m_Download_XML_Secuence = false;
    /// <summary>
    /// Each flag is set just before its BAL call. It is cleared, and its button re-enabled, at
    /// ToDisableConección, at either exception-with-reset step, or in that handler's catch; the
    /// View PDF flag is also cleared at OpenFileforMoreInvoiceFields on success.
    /// </summary>
    private bool m_view_PDF_Secuence = false;
    private bool m_Download_PDF_Secuence = false;

    /// <summary>
    /// Starts empty and is replaced by the set delivered at LoadDataInGridControl. Table 0 feeds
    /// the grid, and the More Info action reads table 1.
    /// </summary>
    private DataSet m_DataSetHeader = new DataSet();

    private string _FormPermiss;
    private string _User;
    private InvoicesModule _Module;
    /// <summary>
    /// This default instance is replaced in Form1_Load by one built with process info, and only
    /// that one has CallBackAsync attached.
    /// </summary>
    private ComprobantesBAL m_BAL = new ComprobantesBAL();

    #endregion

    #region Constructors

    public InvoiceListForm()
    {
        InitializeComponent();
    }

    #endregion

    #region Properties

    /// <summary>
    /// Pass-through accessors for the values given to StartForm; they must be set before the form
    /// is shown to take effect on load.
    /// </summary>
    public string GetReceiptKind()
    {
        return _FormPermiss;
    }

    public void SetReceiptKind(string value)
    {
        _FormPermiss = value;
    }

    /// <summary>
    /// The value compared with CustomerDirection to choose Customer or Supplier for PDF work, and
    /// passed on to InvoiceListForm2.
    /// </summary>
    public string GetDirection()
    {
        return _User;
    }

    public void SetDirection(string value)
    {
        _User = value;
    }

    /// <summary>
    /// Module passed to every BAL call and to InvoiceListForm2.
    /// </summary>
    public InvoicesModule GetInvoicesModule()
    {
        return _Module;
    }

    public void SetInvoicesModule(InvoicesModule value)
    {
        _Module = value;
    }

    #endregion

    #region Events
    #region Form1_Load
    /// <summary>
    /// Builds the selectors and splash first, because the callback and the handlers use them, and
    /// then starts loading through the BAL.
    /// </summary>
    private void Form1_Load(object sender, EventArgs e)
    {
        FormNameBarStaticItem.Caption = Name;
        m_GridRowSelector = new LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector(GRV_Data);
        m_GridRowSelector_Detail = new LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector(GRV_Detail_For3rd_Level);
        m_ProgressControl = new CTRL_LoadingSplash(this);

        // Builds the BAL with the fixed process description from GetLorvavexProcess_info,
        // replacing the field's default instance.
        CLS_LorvavexProcess_Info LorvavexProcess_Info = GetLorvavexProcess_info();
        m_BAL = new ComprobantesBAL(LorvavexProcess_Info);
        // Subscribes before StartForm so that callback steps raised during the start are handled.
        m_BAL.OnCallback += CallBackAsync;

        m_BAL.StartForm(GetReceiptKind(), GetDirection(), GetInvoicesModule());
        // Fits columns to whatever is bound at this point; LoadDataInGridControl fits them again
        // once data arrives.
        GRV_Data.BestFitColumns();
    }
    #endregion

    #region btn_Download_XML_ItemClick
    /// <summary>
    /// Opens an XML preview for exactly one selected invoice; zero rows or a null selector gives
    /// the select message, and two or more gives the select-only-one message.
    /// </summary>
    private void btn_Download_XML_ItemClick(object sender, ItemClickEventArgs e)
    {
        CLS_ResultInfo UI_Result = new CLS_ResultInfo();

        try
        {
            if (!(m_GridRowSelector is null))
            {
                if (m_GridRowSelector.SelectedCount == 0)
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle,
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                else if (m_GridRowSelector.SelectedCount == 1)
                {
                    XmlPreviewForm FRM = new XmlPreviewForm();
                    // A separate BAL built without process info, used only for this synchronous
                    // GetResult call.
                    ComprobantesBAL BAL = new ComprobantesBAL();

                    // Reads the row's DocumentEntry column as text and parses it; a missing or
                    // non-numeric value throws and ends in the catch's message.
                    int DocumentEntry = Convert.ToInt32(((DataRowView)m_GridRowSelector.GetSelectedRow(0))["DocumentEntry"].ToString());
                    UI_Result = BAL.GetResult(DocumentEntry, GetInvoicesModule());

                    FRM.SetResultInfo(UI_Result);
                    FRM.ShowDialog();
                    // A form shown with ShowDialog is not disposed when closed, so it is disposed
                    // here.
                    FRM.Dispose();
                }
                else
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_only_invoice, Core.CommonInfo.CommonResources.MessageTitle,
                        MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
            else
            {
                MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle,
                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, Core.CommonInfo.CommonResources.Msg_Exception, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
    #endregion

    #region btn_XML_Download_All_ItemClick
    /// <summary>
    /// Starts a background XML download for all checked rows into a folder picked through a save
    /// dialog.
    /// </summary>
    private void btn_XML_Download_All_ItemClick(object sender, ItemClickEventArgs e)
    {
        string DownLoadPath = "";
        try
        {
            if (!(m_GridRowSelector is null))
            {
                if (m_GridRowSelector.SelectedCount == 0)
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                else if (m_GridRowSelector.SelectedCount > 0)
                {
                    DownLoadPath = string.Empty;
                    // The dialog is used only to pick a folder: Path.GetDirectoryName keeps the
                    // folder and drops the typed name, so D:\out\x gives D:\out.
                    SaveFileDialog saveFileDialog = new SaveFileDialog();
                    saveFileDialog.FileName = Core.CommonInfo.CommonResources.Msg_Select_File_For_Save;
                    if (saveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        string FileName = saveFileDialog.FileName;
                        DownLoadPath = Path.GetDirectoryName(FileName);
                    }
                    else
                    {
                        // Cancelling returns before the flag is set, so no button state changes.
                        return;
                    }

                    // Set before the call so the callback's preload step disables this button and
                    // a later step re-enables it.
                    m_Download_XML_Secuence = true;
                    m_BAL.StartDownloadXML(m_GridRowSelector, GetInvoicesModule(), DownLoadPath);
                }
            }
            else
            {
                MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }
        catch (Exception ex)
        {
            // Undoes the flag and button state when the start call throws, because no callback
            // step would do it.
            m_Download_XML_Secuence = false;
            btn_XML_Download_All.Enabled = true;
            MessageBox.Show(ex.Message, Core.CommonInfo.CommonResources.Msg_Exception, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
    #endregion

    #region btn_View_PDF_ItemClick
    /// <summary>
    /// Starts the background PDF view for the checked rows; the report itself is shown later at the
    /// ViewFileForPDF_Preview step.
    /// </summary>
    private void btn_View_PDF_ItemClick(object sender, ItemClickEventArgs e)
    {
        try
        {
            if (!(m_GridRowSelector is null))
            {
                if (m_GridRowSelector.SelectedCount == 0)
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                else if (m_GridRowSelector.SelectedCount > 0)
                {
                    m_view_PDF_Secuence = true;
                    // Any direction other than CUSTOMER_DIRECTION, null included, is sent as
                    // Supplier.
                    m_BAL.StartViewPDF(m_GridRowSelector, GetInvoicesModule(), GetDirection() == CustomerDirection ? eCFDDirection.Customer : eCFDDirection.Supplier);
                }
            }
            else
            {
                MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }
        catch (Exception ex)
        {
            m_view_PDF_Secuence = false;
            btn_View_PDF.Enabled = true;
            MessageBox.Show(ex.Message, Core.CommonInfo.CommonResources.Msg_Exception, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
    #endregion

    #region btn_PDF_Download_All_ItemClick
    /// <summary>
    /// Same folder-picking and flag flow as the XML download, with the direction also passed to the
    /// BAL.
    /// </summary>
    private void btn_PDF_Download_All_ItemClick(object sender, ItemClickEventArgs e)
    {
        string DownLoadPath = "";
        try
        {
            if (!(m_GridRowSelector is null))
            {
                if (m_GridRowSelector.SelectedCount == 0)
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                else if (m_GridRowSelector.SelectedCount > 0)
                {
                    DownLoadPath = string.Empty;
                    SaveFileDialog saveFileDialog = new SaveFileDialog();
                    saveFileDialog.FileName = Core.CommonInfo.CommonResources.Msg_Select_File_For_Save;
                    if (saveFileDialog.ShowDialog() == DialogResult.OK)
                    {
                        string FileName = saveFileDialog.FileName;
                        DownLoadPath = Path.GetDirectoryName(FileName);
                    }
                    else
                    {
                        return;
                    }

                    m_Download_PDF_Secuence = true;
                    m_BAL.StartDownLoadPDF(m_GridRowSelector, GetInvoicesModule(), DownLoadPath, GetDirection() == CustomerDirection ? eCFDDirection.Customer : eCFDDirection.Supplier);
                }
            }
            else
            {
                MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }
        catch (Exception ex)
        {
            m_Download_PDF_Secuence = false;
            btn_PDF_Download_All.Enabled = true;
            MessageBox.Show(ex.Message, Core.CommonInfo.CommonResources.Msg_Exception, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
    #endregion

    #region Btn_More_Invoice_Info_ItemClick
    /// <summary>
    /// Opens InvoiceListForm2 for one selected invoice, filtered by its UUID, over the second table
    /// of the loaded data set.
    /// </summary>
    private void Btn_More_Invoice_Info_ItemClick(object sender, ItemClickEventArgs e)
    {
        try
        {
            if (!(m_GridRowSelector is null))
            {
                if (m_GridRowSelector.SelectedCount == 0)
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                else if (m_GridRowSelector.SelectedCount == 1)
                {
                    // The row's UUID is passed to SetFilter.
                    String UUID = ((DataRowView)m_GridRowSelector.GetSelectedRow(0))["UUID"].ToString();
                    InvoiceListForm2 FRM = new InvoiceListForm2();
                    // Needs a loaded set with at least two tables; on the initial empty set this
                    // indexing throws and the catch shows the message.
                    FRM.SetInvoicesTable(m_DataSetHeader.Tables[1]);
                    FRM.SetModule(GetInvoicesModule());
                    FRM.SetFilter(UUID);
                    FRM.SetDirection(GetDirection());
                    FRM.ShowDialog();
                }
                else
                {
                    MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_only_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
            else
            {
                MessageBox.Show(Core.CommonInfo.CommonResources.Msg_Select_invoice, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message, Core.CommonInfo.CommonResources.Msg_Exception, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
    #endregion

    #region btn_Export_ItemClick
    /// <summary>
    /// Exports the grid to Excel and opens it when the main view has rows; the returned path is not
    /// used.
    /// </summary>
    private void btn_Export_ItemClick(object sender, ItemClickEventArgs e)
    {
        // RowCount counts the rows the main view currently shows, so an empty view gives the
        // no-data message.
        if (GRV_Data.RowCount > 0)
        {
            string RouteFile = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GRC_Data);

            return;
        }

        MessageBox.Show(Core.CommonInfo.CommonResources.Msg_NoData_To_Export, Core.CommonInfo.CommonResources.Msg_Process, MessageBoxButtons.OK, MessageBoxIcon.Information);
    }
    #endregion
    #endregion

    #region Secondary Logic
    /// <summary>
    /// Single dispatcher for BAL progress steps, keyed on StepCustom; unknown steps are ignored and
    /// any exception is shown as a message box.
    /// </summary>
    private void CallBackAsync(object sender, CLS_BackgroundResponseInfo objBackgroundResponse)
    {
        try
        {
            string StepCustom = objBackgroundResponse.StepCustom;
            switch (StepCustom)
            {
                // Start of background work: clears bEnableEvents, shows the splash and disables
                // the button of each active sequence.
                case CommonStepCustom.PreLoadingInvoicesInGridControl:
                    {
                        bEnableEvents = false;
                        m_ProgressControl.Show(objBackgroundResponse.MssgGral, objBackgroundResponse.MssgDet);

                        if (m_Download_XML_Secuence)
                            btn_XML_Download_All.Enabled = false;

                        if (m_view_PDF_Secuence)
                            btn_View_PDF.Enabled = false;

                        if (m_Download_PDF_Secuence)
                            btn_PDF_Download_All.Enabled = false;

                        break;
                    }
                // Binds table 0 as the main rows; the detail view fills through the "Details"
                // relation set up in the designer, so that relation must exist in the delivered
                // set.
                case CommonStepCustom.LoadDataInGridControl:
                    {
                        m_DataSetHeader = (DataSet)objBackgroundResponse.Obj;
                        GRC_Data.DataSource = m_DataSetHeader.Tables[0];
                        GRC_Data.RefreshDataSource();
                        GRV_Data.BestFitColumns();
                        GRV_Detail_For3rd_Level.BestFitColumns();
                        break;
                    }
                // Completion step: fills the bar to 100 and pauses one second before the loaded
                // message, then re-enables and clears every active sequence. The splash is not
                // hidden here.
                case CommonStepCustom.ToDisableConección:
                    {
                        m_ProgressControl.SetProgressValue(100);
                        m_ProgressControl.Refresh();
                        int ms = 1000;
                        // Thread.Sleep blocks whichever thread raised this callback for the full
                        // second.
                        System.Threading.Thread.Sleep(ms);
                        MessageBox.Show(Core.CommonInfo.CommonResources.Msg_LoadedData, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        if (m_Download_XML_Secuence)
                        {
                            btn_XML_Download_All.Enabled = true;
                            m_Download_XML_Secuence = false;
                        }

                        if (m_view_PDF_Secuence)
                        {
                            btn_View_PDF.Enabled = true;
                            m_view_PDF_Secuence = false;
                        }

                        if (m_Download_PDF_Secuence)
                        {
                            btn_PDF_Download_All.Enabled = true;
                            m_Download_PDF_Secuence = false;
                        }
                        break;
                    }
                // The only step that sets bEnableEvents again and hides the splash; View PDF is
                // re-enabled only when StrValue equals the exact string below.
                case CommonStepCustom.OpenFileforMoreInvoiceFields:
                    {
                        if (objBackgroundResponse.StrValue == "EvreyThingOk")
                        {
                            btn_View_PDF.Enabled = true;
                            m_view_PDF_Secuence = false;
                        }
                        bEnableEvents = true;
                        m_ProgressControl.Hide();
                        break;
                    }
                // Shows the message only; sequence flags and buttons stay as they are.
                case CommonStepCustom.NotifyExceptionMessage:
                    {
                        MessageBox.Show(objBackgroundResponse.MssgGral, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    }
                // Error-icon message, then the same sequence reset as the completion step; the
                // splash is left visible.
                case CommonStepCustom.NotifyExceptionMessage_And_Close_Progress:
                    {
                        MessageBox.Show(objBackgroundResponse.MssgGral, Core.CommonInfo.CommonResources.MessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                        if (m_Download_XML_Secuence)
                        {
                            btn_XML_Download_All.Enabled = true;
                            m_Download_XML_Secuence = false;
                        }

                        if (m_view_PDF_Secuence)
                        {
                            btn_View_PDF.Enabled = true;
                            m_view_PDF_Secuence = false;
                        }

                        if (m_Download_PDF_Secuence)
                        {
                            btn_PDF_Download_All.Enabled = true;
                            m_Download_PDF_Secuence = false;
                        }
                        break;
                    }
                case CommonStepCustom.NotifyExceptionMessage_Plus:
                    {
                        // Shows StrValue rather than MssgGral, with default caption and buttons.
                        MessageBox.Show(objBackgroundResponse.StrValue);
                        if (m_Download_XML_Secuence)
                        {
                            btn_XML_Download_All.Enabled = true;
                            m_Download_XML_Secuence = false;
                        }

                        if (m_view_PDF_Secuence)
                        {
                            btn_View_PDF.Enabled = true;
                            m_view_PDF_Secuence = false;
                        }

                        if (m_Download_PDF_Secuence)
                        {
                            btn_PDF_Download_All.Enabled = true;
                            m_Download_PDF_Secuence = false;
                        }
                        break;
                    }
                // ObjList is read by position: 0 is the report index, 1 an ArrayList of values and
                // 2 an id. A shorter list or other types throw into the catch.
                case CommonStepCustom.ViewFileForPDF_Preview:
                    {
                        CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();
                        List<object> ObjList = objBackgroundResponse.ObjList;
                        int reportIndex = Convert.ToInt32(ObjList[0]);
                        ArrayList ListValues = (ArrayList)ObjList[1];
                        int pkId = Convert.ToInt32(ObjList[2]);
                        CLS_Report MyReportClass = new CLS_Report();
                        MyReportClass.PerformReport(reportIndex, ListValues, 0);
                        // Called after PerformReport returns, with the fixed first argument 99 and
                        // the id from ObjList.
                        qrCodeBAL.DeleteQRCode(99, pkId);
                        break;
                    }
                // Steps not listed are ignored.
                default:
                    break;
            }
        }
        catch (Exception ex)
        {
            MessageBox.Show(ex.Message);
        }
    }
    #endregion

    #region Private_Functions

    /// <summary>
    /// Returns a new process description on each call; apart from the two resource strings and the
    /// configured IPv4, every value is a literal.
    /// </summary>
    private CLS_LorvavexProcess_Info GetLorvavexProcess_info()
    {
        CLS_LorvavexProcess_Info LorvavexProcess_Info = new CLS_LorvavexProcess_Info()
        {
            Id = 1,
            PROCESSID = "8FFD7333-A29D-4E8C-9B86-EC443D0C87A3",
            MODULE = "MO_",
            NAME = Core.CommonInfo.CommonResources.NAME,
            DESCRIPTION = Core.CommonInfo.CommonResources.DESCRIPTION,
            ISAUTO = false,
            SERVER0 = false,
            FORM = true,
            SERVER0IP = LORVAVEX.EVRERA.CommonInfo.CommonProcessConfig.ProcessIPv4,
            SERVER0PORT = 3578
        };
        return LorvavexProcess_Info;
    }
    #endregion
}
