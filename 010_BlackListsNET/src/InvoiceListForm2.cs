/*
 * Shows a grid of payment receipts and lets the user view or save the XML and PDF of the checked
 * rows, or export the grid to Excel. Callers set the table, filter, module and direction through
 * the setters before the form is shown, because the Load handler reads them to start loading
 * through a ComprobantesBAL. That BAL reports progress through HandleAsyncResponse, which fills
 * the grid and toggles the ribbon buttons. Each download or view handler raises its own busy flag
 * before starting a BAL operation. The callback disables the matching button on TASK_STARTING,
 * then re-enables it and clears the flag on COMPLETE, HARD_EXCEPTION or DIALOG_EXCEPTION.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Comprobantes;
using System.IO;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Threading;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.WinForms.eBook;

/// <summary>
/// Vista que visualiza los comprobantes recibidos y para exportar el comprobante de pago.
/// </summary>
public sealed class InvoiceListForm2
    : eBookGeneralRibbonForm {

    #region Fields

    /// <summary>
    /// Created in the Load handler, shown on TASK_STARTING and hidden only on CANCELING, so
    /// COMPLETE leaves it on screen until a CANCELING step arrives.
    /// </summary>
    private LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash loadingSplash;
    /// <summary>
    /// Instancia de variable
    /// </summary>
    GridCheckBoxRowSelector mRowHandler;
    /// <summary>
    /// Indicador de descarga de XML en proceso
    /// </summary>
    private bool IsNowDownLoadXML;
    /// <summary>
    /// Indicador de descarga de PDF en proceso
    /// </summary>
    private bool IsNowDownLoadPDF;
    /// <summary>
    /// Indicador de visualización de PDF en proceso
    /// </summary>
    bool isCredit = false;
    /// <summary>
    /// Passed to LoadPayment in the Load handler and never bound to the grid directly; the grid
    /// shows the table that the BAL returns in the FILLING_TABLE step.
    /// </summary>
    private DataTable mDtSrc;
    /// <summary>
    /// Passed as the second argument of LoadPayment; it is read only once, at Load.
    /// </summary>
    private string mStrDate;
    /// <summary>
    /// Passed to every BAL call that fetches, views or downloads receipts, so it must be set before
    /// any button is used.
    /// </summary>
    private CLS_Enums_Info.InvoicesModule mModuleId;
    /// <summary>
    /// Compared with "RECEIVED" by the PDF handlers: "RECEIVED" sends eCFDDirection.Issued, and any
    /// other value, including null, sends eCFDDirection.Received.
    /// </summary>
    private string mStrMode;
    private IContainer components;
    private BarButtonItem BtnViewXML;
    private BarButtonItem BtnDownLoadXML;
    private BarButtonItem BTNViewPDF;
    private BarButtonItem BtnDownLoadPDF;
    private DevExpress.XtraBars.Ribbon.RibbonPage RibbonPagePayments;
    private DevExpress.XtraBars.Ribbon.RibbonPageGroup RibbonPageGroupPayments;
    private DevExpress.Utils.ImageCollection ImgCollection32;
    private BarButtonItem BtnExprtReport;
    /// <summary>
    /// Its DataSource is assigned only in the FILLING_TABLE branch, and the Excel export reads from
    /// this control.
    /// </summary>
    private DevExpress.XtraGrid.GridControl GrdCntrlPayments;
    /// <summary>
    /// Set as non-editable in the designer; the Load handler wraps it in the checkbox row selector
    /// that every button handler reads.
    /// </summary>
    private DevExpress.XtraGrid.Views.Grid.GridView GrdView;
    /// <summary>
    /// Instancia de variable
    /// </summary>
    private ComprobantesBAL comprobantesBAL = new ComprobantesBAL();

    #endregion

    #region Constructor

    /// <summary>
    /// Cuando se instancia la clase para agregar los componentes instalados.
    /// </summary>
    public InvoiceListForm2() {
        // Wires the Load event to DshDownload_Load, which reads the values given through the
        // setters, so they must be assigned between construction and showing the form.
        InitializeComponent();
    }

    #endregion

    #region Properties

    /// <summary>
    ///  Propiedad que recibir el tabla de datos a visualizar.
    /// </summary>
    /// <returns></returns>
    public DataTable GetInvoicesTable() {
        return mDtSrc;
    }
    /// <summary>
    ///  Procedimiento que asigna el tabla de datos a visualizar.
    /// </summary>
    /// <param name="DtSrc"></param>
    public void SetInvoicesTable(DataTable DtSrc) {
        // Stores the reference only; because it is read just once in the Load handler, calling
        // this after the form is shown does not reload the grid.
        mDtSrc = DtSrc;
    }
    /// <summary>
    ///  Propiedad que recibir la fecha de comprobante a buscar.
    /// </summary>
    /// <returns></returns>
    public string GetFilter() {
        return mStrDate;
    }

    /// <summary>
    ///  Procedimiento que asigna la fecha de comprobante a buscar.
    /// </summary>
    /// <param name="strDate"></param>
    public void SetFilter(string strDate) {
        mStrDate = strDate;
    }
    /// <summary>
    ///  Propiedad que recibir el modulo tipo de comprobante a buscar.
    /// </summary>
    /// <returns></returns>
    public CLS_Enums_Info.InvoicesModule GetModule() {
        return mModuleId;
    }
    /// <summary>
    ///  Procedimiento que asigna modulo tipo de comprobante a buscar.
    /// </summary>
    /// <param name="Id"></param>
    public void SetModule(CLS_Enums_Info.InvoicesModule Id) {
        mModuleId = Id;
    }
    /// <summary>
    ///  Propiedad que recibir el modo de busqueda de comprobantes.
    /// </summary>
    /// <returns></returns>
    public string GetDirection() {
        return mStrMode;
    }
    /// <summary>
    ///  Procedimiento que asigna el modo de busqueda de comprobantes.
    /// </summary>
    /// <param name="mStrMode"></param>
    public void SetDirection(string mStrMode) {
        // The parameter shares the field's name, so the field is reached through this.
        this.mStrMode = mStrMode;
    }

    #endregion

    #region Private Events

    /// <summary>
    /// Evento que muestra los componentes instalados.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void DshDownload_Load(object sender, EventArgs e) {
        this.FormNameBarStaticItem.Caption = this.Name;
        // Until this runs, mRowHandler is null, which is the case the button handlers answer with
        // the selection message.
        mRowHandler = new GridCheckBoxRowSelector(GrdView);
        loadingSplash = new CTRL_LoadingSplash(this);
        var lorvavexProcess = GetLorvavexProcess();
        // Replaces the instance built by the field initializer, and only this new one gets the
        // callback below; the subscription must happen before LoadPayment so that no early step is
        // missed.
        comprobantesBAL = new ComprobantesBAL(lorvavexProcess);
        comprobantesBAL.OnCallback += new ComprobantesBAL.Callback(HandleAsyncResponse);
        // Rows do not come back here: they arrive later as a FILLING_TABLE step handled by
        // HandleAsyncResponse.
        comprobantesBAL.LoadPayment(GetInvoicesTable(), GetFilter());
        // Fits only the columns present at this moment; the FILLING_TABLE branch fits them again
        // once data is bound.
        GrdView.BestFitColumns();
    }
    /// <summary>
    /// Evento que muestra el XML del comprobante seleccionado.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void BtnViewXML_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
        CLS_ResultInfo objResult = new CLS_ResultInfo();
        int selectedNum = 0;
        try {

            if (mRowHandler != null) {
                if (mRowHandler.SelectedCount == 0) {
                    MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // The preview shows a single result, so exactly one checked row is needed; two or
                // more gives the "only one" message.
                if (mRowHandler.SelectedCount == 1) {
                    var selectedRow = mRowHandler.GetSelectedRow(0);
                    // Reads the "Id" column through its string form; a missing column or a
                    // non-numeric value throws and is shown by the catch below.
                    selectedNum = Convert.ToInt32((selectedRow as DataRowView)["Id"].ToString());

                    // The using block disposes the preview once its modal ShowDialog returns.
                    using (XmlPreviewForm cdshrepo = new XmlPreviewForm()) {
                    // A separate BAL without the callback is used here, and the result comes back
                    // as a return value instead of through HandleAsyncResponse.
                    ComprobantesBAL cbl = new ComprobantesBAL();
                    CLS_ResultInfo result = new CLS_ResultInfo();
                    result = cbl.GetResult(selectedNum, GetModule());
                    cdshrepo.SetResultInfo(result);
                    cdshrepo.ShowDialog();
                    }

                } else {
                    MessageBox.Show("Solo se permite seleccionar un pago", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

            } else {
                MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        } catch (Exception ex) {
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

    }
    /// <summary>
    /// Evento que descarga comprobantes XML en la carpeta seleccionada.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void BtnDownLoadXML_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
        string path = default;
        SaveFileDialog saveFileDialog = default;
        try {

            if (mRowHandler != null) {
                if (mRowHandler.SelectedCount == 0) {
                    MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                // Zero was handled just above, so when this is reached the selection count is
                // always positive.
                if (mRowHandler.SelectedCount > 0) {

                    path = string.Empty;
                    saveFileDialog = new SaveFileDialog();
                    // The dialog only picks a folder: the typed file name is thrown away, and only
                    // its directory, from Path.GetDirectoryName, is passed on.
                    saveFileDialog.FileName = "Archivos PDF (*.pdf)";
                    if (saveFileDialog.ShowDialog() == DialogResult.OK) {
                        path = Path.GetDirectoryName(saveFileDialog.FileName);
                    } else {
                        // Cancelling the dialog returns before the busy flag is set, so no button
                        // state changes.
                        return;
                    }
                    // Set before the call so the TASK_STARTING callback knows to disable this
                    // button.
                    IsNowDownLoadXML = true;
                    // Hands over the selector itself, not the rows, along with the module and the
                    // target folder.
                    comprobantesBAL.StartDownloadXML(mRowHandler, GetModule(), path);

                }

            } else {
                MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        } catch (Exception ex) {
            // Clears the flag and re-enables the button when starting fails, since no COMPLETE or
            // exception step will arrive to do it.
            IsNowDownLoadXML = false;
            BtnDownLoadXML.Enabled = true;

            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }
    /// <summary>
    /// Evento el cual desarga comprobantes PDF en la carpeta seleccionada.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void BtnDownLoadPDF_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
        string path = default;
        SaveFileDialog saveFileDialog = default;
        try {

            if (mRowHandler != null) {
                if (mRowHandler.SelectedCount == 0) {
                    MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                if (mRowHandler.SelectedCount > 0) {

                    path = string.Empty;
                    saveFileDialog = new SaveFileDialog();
                    saveFileDialog.FileName = "Archivos PDF (*.pdf)";
                    if (saveFileDialog.ShowDialog() == DialogResult.OK) {
                        path = Path.GetDirectoryName(saveFileDialog.FileName);
                    } else {
                        return;
                    }
                    // Same flag protocol as the XML download, but for the PDF download button.
                    IsNowDownLoadPDF = true;
                    // With the direction "RECEIVED" this sends Issued; for example "SENT" or null
                    // sends Received.
                    comprobantesBAL.StartDownLoadPDF(mRowHandler, GetModule(), path, GetDirection() == "RECEIVED" ? CLS_Enums_Info.eCFDDirection.Issued : CLS_Enums_Info.eCFDDirection.Received);

                }

            } else {
                MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        } catch (Exception ex) {
            IsNowDownLoadPDF = false;
            BtnDownLoadPDF.Enabled = true;

            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }
    }

    /// <summary>
    /// Evento el cual muestra los comprobantes PDF seleccionados.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void BTNViewPDF_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
        try {

            if (mRowHandler != null) {
                if (mRowHandler.SelectedCount == 0) {
                    MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                if (mRowHandler.SelectedCount > 0) {

                    // Acts as the busy flag for the View PDF button, following the same protocol
                    // as the two download flags.
                    isCredit = true;
                    // Unlike the downloads, no folder is asked for; only the selection, the module
                    // and the direction are passed.
                    comprobantesBAL.StartViewPDF(mRowHandler, GetModule(), GetDirection() == "RECEIVED" ? CLS_Enums_Info.eCFDDirection.Issued : CLS_Enums_Info.eCFDDirection.Received);

                }

            } else {
                MessageBox.Show("Seleccionar por lo menos un comprobante", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        } catch (Exception ex) {
            // Undoes the flag and the button state when the call throws before any callback resets
            // them.
            isCredit = false;
            BTNViewPDF.Enabled = true;
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

    }

    /// <summary>
    /// Evento el cual desarga reporte Excel.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void BtnExprtReport_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e) {
        // Exports through the grid control and returns at once; with no rows it shows a notice
        // instead.
        if (GrdView.RowCount > 0) {
            string datafile = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(GrdCntrlPayments);
            return;
        }
        MessageBox.Show("No existen registros para exportar.", "Atención", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);
    }

    #endregion

    /// <summary>
    /// Handles every step the BAL reports, choosing the branch by the StepCustom string; unknown
    /// steps fall to the empty default.
    /// </summary>
    private void HandleAsyncResponse(object sender, CLS_BackgroundResponseInfo e) {
        try {
            switch (e.StepCustom) {
                case "TASK_STARTING":
                    // Turned off for the running task; only the CANCELING branch turns it back on.
                    bEnableEvents = false;
                    this.loadingSplash.Show(e.MssgGral, e.MssgDet);
                    // Each flag guards its own button, so several can be disabled at once if their
                    // operations overlap.
                    if (IsNowDownLoadXML) {
                        BtnDownLoadXML.Enabled = false;
                    }
                    if (isCredit) {
                        BTNViewPDF.Enabled = false;
                    }

                    if (IsNowDownLoadPDF) {
                        BtnDownLoadPDF.Enabled = false;
                    }

                    break;
                case "FILLING_TABLE":
                    GrdCntrlPayments.DataSource = e.TableValue;
                    GrdCntrlPayments.RefreshDataSource();
                    GrdView.BestFitColumns();
                    // Best fit runs right after binding so the column widths match the new rows.
                    GrdView.BestFitColumns();
                    break;
                case "COMPLETE":
                    loadingSplash.SetProgressValue(100);
                    loadingSplash.Refresh();
                    // Blocks the handling thread for one second so the full progress bar is
                    // visible before the message box.
                    Thread.Sleep(1000);
                    MessageBox.Show("La descarga se realizo correctamente ", "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    if (IsNowDownLoadXML) {
                        BtnDownLoadXML.Enabled = true;
                        IsNowDownLoadXML = false;
                    }
                    if (isCredit) {
                        BTNViewPDF.Enabled = true;
                        isCredit = false;
                    }

                    if (IsNowDownLoadPDF) {
                        BtnDownLoadPDF.Enabled = true;
                        IsNowDownLoadPDF = false;
                    }
                    break;
                case "CANCELING":
                    // Only a CANCELING step whose value is "Pagos" re-enables View PDF; the other
                    // buttons and flags are left as they are.
                    if (e.StrValue == "Pagos") {
                        BTNViewPDF.Enabled = true;
                        isCredit = false;
                    }
                    bEnableEvents = true;
                    loadingSplash.Hide();

                    break;
                case "INFORMATION":
                    MessageBox.Show(e.MssgGral, "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    break;
                case "HARD_EXCEPTION":
                    // Same reset of all three flags as COMPLETE, but with an error icon and no
                    // progress update.
                    MessageBox.Show(e.MssgGral, "LORVAVEX", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    if (IsNowDownLoadXML) {
                        BtnDownLoadXML.Enabled = true;
                        IsNowDownLoadXML = false;
                    }
                    if (isCredit) {
                        BTNViewPDF.Enabled = true;
                        isCredit = false;
                    }

                    if (IsNowDownLoadPDF) {
                        BtnDownLoadPDF.Enabled = true;
                        IsNowDownLoadPDF = false;
                    }
                    break;
                case "DIALOG_EXCEPTION":
                    // Shows StrValue rather than MssgGral, with the default caption and icon.
                    MessageBox.Show(e.StrValue);
                    if (IsNowDownLoadXML) {
                        BtnDownLoadXML.Enabled = true;
                        IsNowDownLoadXML = false;
                    }
                    if (isCredit) {
                        BTNViewPDF.Enabled = true;
                        isCredit = false;
                    }

                    if (IsNowDownLoadPDF) {
                        BtnDownLoadPDF.Enabled = true;
                        IsNowDownLoadPDF = false;
                    }
                    break;
                // Expects ObjList to hold three items: a business object id, an ArrayList of
                // report data and a report id; fewer items or other types throw, which the catch
                // below reports.
                case "Generar PDF":

                    var objQR = new CLS_QRCodeBAL();
                    var arrayList = e.ObjList;

                    int bussinesObjectId = Convert.ToInt32(arrayList[0]);
                    ArrayList information = (ArrayList)arrayList[1];
                    int idReport = Convert.ToInt32(arrayList[2]);

                    var objeto = new CLS_Report();

                    // Builds the report from the first two items; the report id is used only for
                    // the QR code removal that follows.
                    objeto.PerformReport(bussinesObjectId, information, 0);

                    objQR.DeleteQRCode(99, idReport);

                    break;
                default:

                    break;
            }
        } catch (Exception ex) {
            // Any failure in any branch ends up here; this catch does not reset the busy flags or
            // the buttons.
            MessageBox.Show(ex.Message);
        }
    }

    /// <summary>
    /// Returns a new, fixed descriptor on every call; the Load handler uses it to build the
    /// callback-enabled BAL.
    /// </summary>
    private CLS_LorvavexProcess_Info GetLorvavexProcess() {
        return new CLS_LorvavexProcess_Info {
            Id = 1,
            PROCESSID = "BLS01",
            MODULE = "BLACKLISTS",
            NAME = "BlackLists.NET",
            DESCRIPTION = "Servicio de BlackLists - Clasificación para el SAT.",
            ISAUTO = false,
            SERVER0 = false,
            FORM = true,
            SERVER0IP = "www.minetraware.com.mx",
            SERVER0PORT = 3578
        };
    }

    /// <summary>
    /// Disposes the designer container only on explicit disposal, then lets the base form release
    /// the rest.
    /// </summary>
    protected override void Dispose(bool disposing) {
        if (disposing && components != null) {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    /// <summary>
    /// Adds five buttons, with item ids 9 to 13, to a single ribbon group, binds the large images
    /// by index, and fills the client panel with the grid. It also hooks each click handler and the
    /// Load handler; a new ribbon item needs an id of at least MaxItemId.
    /// </summary>
    private void InitializeComponent() {
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InvoiceListForm2));
        this.RibbonPagePayments = new DevExpress.XtraBars.Ribbon.RibbonPage();
        this.RibbonPageGroupPayments = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
        this.BtnViewXML = new DevExpress.XtraBars.BarButtonItem();
        this.BtnDownLoadXML = new DevExpress.XtraBars.BarButtonItem();
        this.BTNViewPDF = new DevExpress.XtraBars.BarButtonItem();
        this.BtnDownLoadPDF = new DevExpress.XtraBars.BarButtonItem();
        this.BtnExprtReport = new DevExpress.XtraBars.BarButtonItem();
        this.ImgCollection32 = new DevExpress.Utils.ImageCollection(this.components);
        this.GrdCntrlPayments = new DevExpress.XtraGrid.GridControl();
        this.GrdView = new DevExpress.XtraGrid.Views.Grid.GridView();
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ImgCollection32)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.GrdCntrlPayments)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.GrdView)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BtnViewXML,
            this.BtnDownLoadXML,
            this.BTNViewPDF,
            this.BtnDownLoadPDF,
            this.BtnExprtReport});
        this.RibbonControl.LargeImages = this.ImgCollection32;
        this.RibbonControl.MaxItemId = 14;
        this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.RibbonPagePayments});
        this.RibbonControl.Size = new System.Drawing.Size(790, 130);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.GrdCntrlPayments);
        this.ClientPanel.Location = new System.Drawing.Point(0, 130);
        this.ClientPanel.Size = new System.Drawing.Size(790, 438);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, "small_0.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(1, "small_1.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(2, "small_2.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(3, "small_3.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(4, "small_4.png");
        // 
        // RibbonPagePayments
        // 
        this.RibbonPagePayments.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.RibbonPageGroupPayments});
        this.RibbonPagePayments.Name = "RibbonPagePayments";
        this.RibbonPagePayments.Text = "Pagos";
        // 
        // RibbonPageGroupPayments
        // 
        this.RibbonPageGroupPayments.ItemLinks.Add(this.BtnViewXML);
        this.RibbonPageGroupPayments.ItemLinks.Add(this.BtnDownLoadXML);
        this.RibbonPageGroupPayments.ItemLinks.Add(this.BTNViewPDF);
        this.RibbonPageGroupPayments.ItemLinks.Add(this.BtnDownLoadPDF);
        this.RibbonPageGroupPayments.ItemLinks.Add(this.BtnExprtReport);
        this.RibbonPageGroupPayments.Name = "RibbonPageGroupPayments";
        this.RibbonPageGroupPayments.Text = "Comprobantes";
        // 
        // BtnViewXML
        // 
        this.BtnViewXML.Caption = "Ver XML";
        this.BtnViewXML.Id = 9;
        this.BtnViewXML.ImageOptions.LargeImageIndex = 1;
        this.BtnViewXML.Name = "BtnViewXML";
        this.BtnViewXML.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.BtnViewXML.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BtnViewXML_ItemClick);
        // 
        // BtnDownLoadXML
        // 
        this.BtnDownLoadXML.Caption = "Descargar XML";
        this.BtnDownLoadXML.Id = 10;
        this.BtnDownLoadXML.ImageOptions.LargeImageIndex = 6;
        this.BtnDownLoadXML.Name = "BtnDownLoadXML";
        this.BtnDownLoadXML.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.BtnDownLoadXML.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BtnDownLoadXML_ItemClick);
        // 
        // BTNViewPDF
        // 
        this.BTNViewPDF.Caption = "Ver PDF";
        this.BTNViewPDF.Id = 11;
        this.BTNViewPDF.ImageOptions.LargeImageIndex = 10;
        this.BTNViewPDF.Name = "BTNViewPDF";
        this.BTNViewPDF.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.BTNViewPDF.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BTNViewPDF_ItemClick);
        // 
        // BtnDownLoadPDF
        // 
        this.BtnDownLoadPDF.Caption = "Descargar PDF";
        this.BtnDownLoadPDF.Id = 12;
        this.BtnDownLoadPDF.ImageOptions.LargeImageIndex = 7;
        this.BtnDownLoadPDF.Name = "BtnDownLoadPDF";
        this.BtnDownLoadPDF.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.BtnDownLoadPDF.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BtnDownLoadPDF_ItemClick);
        // 
        // BtnExprtReport
        // 
        this.BtnExprtReport.Caption = "Exportar Excel";
        this.BtnExprtReport.Id = 13;
        this.BtnExprtReport.ImageOptions.LargeImageIndex = 14;
        this.BtnExprtReport.Name = "BtnExprtReport";
        this.BtnExprtReport.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BtnExprtReport_ItemClick);
        // 
        // ImgCollection32
        // 
        this.ImgCollection32.ImageSize = new System.Drawing.Size(32, 32);
        this.ImgCollection32.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("ImgCollection32.ImageStream")));
        this.ImgCollection32.Images.SetKeyName(0, "large_0.png");
        this.ImgCollection32.Images.SetKeyName(1, "large_1.png");
        this.ImgCollection32.Images.SetKeyName(2, "large_2.png");
        this.ImgCollection32.Images.SetKeyName(3, "large_3.png");
        this.ImgCollection32.Images.SetKeyName(4, "large_4.png");
        this.ImgCollection32.Images.SetKeyName(5, "large_5.png");
        this.ImgCollection32.Images.SetKeyName(6, "large_6.png");
        this.ImgCollection32.Images.SetKeyName(7, "large_7.png");
        this.ImgCollection32.Images.SetKeyName(8, "large_8.png");
        this.ImgCollection32.Images.SetKeyName(9, "large_9.png");
        this.ImgCollection32.Images.SetKeyName(10, "large_10.png");
        this.ImgCollection32.Images.SetKeyName(11, "large_11.png");
        this.ImgCollection32.Images.SetKeyName(12, "large_12.png");
        this.ImgCollection32.Images.SetKeyName(13, "large_13.png");
        this.ImgCollection32.Images.SetKeyName(14, "large_14.png");
        // 
        // GrdCntrlPayments
        // 
        this.GrdCntrlPayments.Dock = System.Windows.Forms.DockStyle.Fill;
        this.GrdCntrlPayments.Location = new System.Drawing.Point(0, 0);
        this.GrdCntrlPayments.MainView = this.GrdView;
        this.GrdCntrlPayments.MenuManager = this.RibbonControl;
        this.GrdCntrlPayments.Name = "GrdCntrlPayments";
        this.GrdCntrlPayments.Size = new System.Drawing.Size(790, 438);
        this.GrdCntrlPayments.TabIndex = 0;
        this.GrdCntrlPayments.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GrdView});
        // 
        // GrdView
        // 
        this.GrdView.GridControl = this.GrdCntrlPayments;
        this.GrdView.Name = "GrdView";
        this.GrdView.OptionsBehavior.Editable = false;
        this.GrdView.OptionsFind.AlwaysVisible = true;
        this.GrdView.OptionsView.ColumnAutoWidth = false;
        this.GrdView.OptionsView.ShowFooter = true;
        // 
        // InvoiceListForm2
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(790, 599);
        this.Name = "InvoiceListForm2";
        this.Text = "Comprobantes de pago";
        this.Load += new System.EventHandler(this.DshDownload_Load);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ImgCollection32)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.GrdCntrlPayments)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.GrdView)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();
    }
}
