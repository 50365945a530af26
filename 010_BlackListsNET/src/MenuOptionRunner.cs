using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Comprobantes;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using static LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.CLS_Enums_Info;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.WinForms.eBook.Forms;
using System.IO;
using System.IO.Pipes;
using LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;

public sealed partial class MenuOptionRunner : BaseMenuOptions
{
    public bool hasFlag;
    /// <summary>
    /// Project id taken from the option parameters; it stays 0 unless a case parses one, and
    /// CargarProyecto skips all project loading while it is 0 or negative.
    /// </summary>
    public int projectId;
    /// <summary>
    /// Static, so the pipe opened by RunInSplashScreenModeHelper is the one WriteMessage writes to;
    /// it is null until that method runs.
    /// </summary>
    private static NamedPipeClientStream pipeClient;

    /// <summary>
    /// Dispatches on OptionKeys after CargarParametros has run; a key that matches no case does
    /// nothing and raises no error.
    /// </summary>
    public override void PerformOption()
    {
        CargarParametros();
        switch (base.OptionKeys)
        {
            case "Menu\\BlackListsNET\\ComputeBlackListsNET":
                RunAssemblyBookStructure();
                break;
            case "Menu\\BlackListsNET\\ExportInvoices":
                {
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                    {
                        // Convert.ToInt32 throws on a non-numeric first parameter, so the project
                        // is neither loaded nor the form shown in that case.
                        this.projectId = Convert.ToInt32(this.m_ParameterList[0].ToString());
                    }
                    this.CargarProyecto(this.projectId);
                    MainForm2 lItem = new MainForm2();
                    this.ExecuteForm(lItem);
                    break;
                }
            case "Menu\\BlackListsNET\\LNDownload":
                {
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                    {
                        this.projectId = Convert.ToInt32(this.m_ParameterList[0].ToString());
                    }
                    this.CargarProyecto(this.projectId);
                    // The download job starts after CargarProyecto, so it runs against the project
                    // configuration that call just set.
                    LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process.CLS_DownloadBL downloadBL = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process.CLS_DownloadBL(string.Empty);
                    downloadBL.Start();
                    break;
                }
            case "Menu\\BlackListsNET\\Verification":
                {
                    // An empty or missing list is rejected here with an exception, which lets
                    // ShowVerificationForm read index 0 without a count check.
                    if (this.m_ParameterList == null || this.m_ParameterList.Count <= 0)
                    {
                        throw new Exception("Es necesario ingresar un valor del tipo de ejecución.");
                    }
                    // The project id sits at index 4 and is read only when at least five
                    // parameters exist; with fewer, projectId keeps its earlier value and the
                    // project load is skipped if that is 0.
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 4)
                    {
                        this.projectId = Convert.ToInt32(this.m_ParameterList[4].ToString());
                    }
                    this.CargarProyecto(this.projectId);
                    this.ShowVerificationForm(this.m_ParameterList);
                    break;
                }
            case "Menu\\BlackListsNET\\Configuration":
                {
                    SettingsForm lItem = new SettingsForm();
                    this.ExecuteForm(lItem);
                    break;
                }
            case "Menu\\BlackListsNET\\Documentation":
                this.RunInSplashScreenModeHelper();
                break;
            case "Menu\\BlackListsNET\\InvoiceBook":
                this.CFDVent();
                break;
            case "Menu\\BlackListsNET\\checkoutBook":
                this.ReciboVent();
                break;
            case "Menu\\BlackListsNET\\ProviderDocument":
                this.TaxPayerReport();
                break;
            case "Menu\\BlackListsNET\\User":
                {
                    CsvDownloadForm lItem = new CsvDownloadForm();
                    this.ExecuteForm(lItem);
                    break;
                }
            case "Menu\\BlackListsNET\\UserVerification":
                {
                    BlackListVerificationForm lItem = new BlackListVerificationForm();
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                    {
                        // The first parameter is handed to the form as-is through SetRfcs; no
                        // parsing or splitting happens here.
                        lItem.SetRfcs(this.m_ParameterList[0].ToString());
                    }
                    this.ExecuteForm(lItem);
                    break;
                }
            case "Menu\\BlackListsNET\\mAdmonClnts":
                {
                    ConfigurationForm lItem = new ConfigurationForm();
                    this.ExecuteForm(lItem);
                    break;
                }
            case "Menu\\BlackListsNET\\mAdmonClnts\\View":
                // These View and DownloadXML keys need one parameter, the record id or
                // comma-separated id list; with no parameters the case does nothing.
                if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                {
                    this.VisualizarComprobante(this.m_ParameterList[0].ToString(), InvoicesModule.Client);
                }
                break;
            case "Menu\\BlackListsNET\\mAdmonProvs\\View":
                if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                {
                    this.VisualizarComprobante(this.m_ParameterList[0].ToString(), InvoicesModule.Invoices);
                }
                break;
            case "Menu\\BlackListsNET\\mAdmonClnts\\DownloadXML":
                if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                {
                    this.DownloadXMLInvoice(this.m_ParameterList[0].ToString(), InvoicesModule.Client);
                }
                break;
            case "Menu\\BlackListsNET\\mAdmonProvs\\DownloadXML":
                if (this.m_ParameterList != null && this.m_ParameterList.Count > 0)
                {
                    this.DownloadXMLInvoice(this.m_ParameterList[0].ToString(), InvoicesModule.Invoices);
                }
                break;
            case "Menu\\BlackListsNET\\AdmonClnts\\View":
                {
                    // These keys need two parameters: the id list at index 0 and a direction list
                    // at index 1, whose first entry picks received or issued documents.
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 1)
                    {
                        this.VisualizarComprobante(this.m_ParameterList[0].ToString(), InvoicesModule.Client, this.m_ParameterList[1].ToString());
                    }
                    break;
                }
            case "Menu\\BlackListsNET\\AdmonProvs\\View":
                {
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 1)
                    {
                        this.VisualizarComprobante(this.m_ParameterList[0].ToString(), InvoicesModule.Invoices, this.m_ParameterList[1].ToString());
                    }
                    break;
                }
            case "Menu\\BlackListsNET\\AdmonClnts\\Download":
                {
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 1)
                    {
                        this.DownloadPDFInvoice(this.m_ParameterList[0].ToString(), InvoicesModule.Client, this.m_ParameterList[1].ToString());
                    }
                    break;
                }
            case "Menu\\BlackListsNET\\AdmonProvs\\Download":
                {
                    if (this.m_ParameterList != null && this.m_ParameterList.Count > 1)
                    {
                        this.DownloadPDFInvoice(this.m_ParameterList[0].ToString(), InvoicesModule.Invoices, this.m_ParameterList[1].ToString());
                    }
                    break;
                }
            case "Menu\\BlackListsNET\\List69NotInvoice":
                {
                    // Only null is checked; ShowReportsForm reads indexes 0 to 6, so a list with
                    // fewer than seven entries throws ArgumentOutOfRangeException.
                    if (this.m_ParameterList != null)
                    {
                        this.ShowReportsForm(this.m_ParameterList);
                    }
                    break;
                }
            case "Menu\\BlackListsNET\\List69BNotInvoice":
                {
                    if (this.m_ParameterList != null)
                    {
                        this.ShowSummaryForm(this.m_ParameterList);
                    }
                    break;
                }
            case "Menu\\BlackListsNET\\Import":
                {
                    // Delegates to CLS_Execute with a form name, an assembly file name and a full
                    // type name; nothing else in this class is involved.
                    new BlackListsNETCore.CLS_Execute().ExecuteOption("FrmImportExportBlackListsNET", "LORVAVEX.MINETRA.Satelites.BlackListsNET.WinForms.dll", "LORVAVEX.MINETRA.Satelites.BlackListsNET.WinForms.FrmImportExportBlackListsNET");
                    break;
                }
        }
    }

    /// <summary>
    /// Disposes the form as soon as the modal dialog closes, so a form passed here cannot be shown
    /// again by the caller.
    /// </summary>
    private void ExecuteForm(System.Windows.Forms.Form lItem)
    {
        using (lItem)
        {
            lItem.ShowDialog();
        }
    }

    /// <summary>
    /// Asks for confirmation first; answering No skips the work without any further message.
    /// </summary>
    public void RunAssemblyBookStructure()
    {
        if (MessageBox.Show("Se realizarán algunas operaciones de configuración de las tablas de BD. ¿Desea continuar?", "Aviso", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
        {
            CHKBlackListsNET item = new CHKBlackListsNET();
            // The progress form reads item.ProgressTable and is shown modeless, while
            // ExecuteAssemblyBookStructure runs synchronously on the same thread and the form
            // closes once that call returns.
            using (xFrmProgress xfrmprogress = new xFrmProgress(item.ProgressTable))
            {
                xfrmprogress.Show();
                item.ExecuteAssemblyBookStructure();
                xfrmprogress.Close();
                MessageBox.Show("Se realizaron algunas operaciones para la estructura y configuración de las tablas.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }
    }

    /// <summary>
    /// Maps positional parameters to form settings: index 0 verification type, 1 article type and
    /// title, 2 origin, 3 auto-send, 5 invoice-totals target, 6 invoices module; index 4 is the
    /// project id already used by PerformOption. Unmatched values keep the defaults set below.
    /// </summary>
    private void ShowVerificationForm(List<string> oParameter)
    {
        BlackListVerificationForm lItem;
        InvoicesModule invoicesModule;
        OriginType originType;
        string text;
        // Defaults used when an index is missing or holds an unrecognised value: CheckoutD, SAT69,
        // All, dsSaveInvoices, Payroll and no auto-send.
        VerificationType verificationType = VerificationType.CheckoutD;
        ArticleType articleType = ArticleType.SAT69;
        originType = OriginType.All;
        SaveInvoiceTotals saveInvoiceTotals = SaveInvoiceTotals.dsSaveInvoices;
        invoicesModule = InvoicesModule.Payroll;
        bool autoSend = false;
        if (oParameter != null)
        {
            text = string.Empty;
            lItem = new BlackListVerificationForm();
            if (oParameter[0].ToString() == "Todos")
            {
                verificationType = VerificationType.Invoices;
                text = "Facturas/Nóminas";
            }
            if (oParameter[0].ToString() == "Pagos")
            {
                verificationType = VerificationType.CheckoutD;
                text = "Pagos";
            }
            if (oParameter.Count > 1)
            {
                if (oParameter[1].ToString() == "Todos")
                {
                    articleType = ArticleType.SAT69;
                    lItem.Text = "Art. 69 del " + text;
                }
                if (oParameter[1].ToString() == "Pagos")
                {
                    articleType = ArticleType.SAT69B;
                    lItem.Text = "Art. 69-B del " + text;
                }
            }
            if (oParameter.Count > 2 && oParameter[2] != null)
            {
                if (oParameter[2].ToString() == "Todos")
                {
                    originType = OriginType.All;
                }
                else
                {
                    if (oParameter[2].ToString() == "Pagos")
                    {
                        originType = OriginType.Receiver;
                    }
                    else
                    {
                        if (oParameter[2].ToString() == "Issued")
                        {
                            originType = OriginType.Issued;
                        }
                    }
                }
            }
            if (oParameter.Count > 3)
            {
                autoSend = oParameter[3].ToString() == "Pagos";
            }
            if (oParameter.Count > 5)
            {
                if (oParameter[5].ToString() == "Todos")
                {
                    saveInvoiceTotals = SaveInvoiceTotals.dsSaveInvoices;
                }
                else
                {
                    saveInvoiceTotals = SaveInvoiceTotals.Table;
                }
            }
            if (oParameter.Count > 6)
            {
                if (oParameter[6].ToString() == "Todos")
                {
                    invoicesModule = InvoicesModule.Invoices;
                }
                else
                {
                    if (oParameter[6].ToString() == "Pagos")
                    {
                        invoicesModule = InvoicesModule.Client;
                    }
                    else
                    {
                        if (oParameter[6].ToString() == "Issued")
                        {
                            invoicesModule = InvoicesModule.Provider;
                        }
                        else
                        {
                            if (oParameter[6].ToString() == "Payroll")
                            {
                                invoicesModule = InvoicesModule.Payroll;
                            }
                        }
                    }
                }
            }
            // All six settings are applied before the dialog opens, so the form sees the final
            // values when it loads.
            lItem.SetVerificationType(verificationType);
            lItem.SetArticleType(articleType);
            lItem.SetOriginType(originType);
            lItem.SetAutoSend(autoSend);
            lItem.SetSaveInvoiceTotals(saveInvoiceTotals);
            lItem.SetInvoicesModule(invoicesModule);
            this.ExecuteForm(lItem);
            return;
        }
        // Reached only when oParameter is null; the Verification case throws before that for a
        // null list.
        System.Windows.Forms.MessageBox.Show("Es necesario ingresar un valor del tipo de ejecución.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
    }

    /// <summary>
    /// Looks up the integrator configuration id by its connector key and opens the tracking dialog
    /// bound to it; an id of 0 or less counts as not configured.
    /// </summary>
    private void CFDVent()
    {
        int integradorId = default(int);
        xEBC860010 lItem = default(xEBC860010);
        CLS_IntegradorConfigBAL integradorConfigBAL = new CLS_IntegradorConfigBAL();
        try
        {
            integradorId = integradorConfigBAL.GetId("LORVAVEX.MINETRA.Connector.eSat.15714.CFD");
            if (integradorId > 0)
            {
                using (lItem = new xEBC860010())
                {
                    lItem.CtrL_SeguimientoEmpresas1.idConfigIntegrador = integradorId;
                    lItem.ShowDialog();
                }
                return;
            }
            // This exception is caught by the catch below as well, so the caller receives the
            // prefixed message wrapping this one.
            throw new Exception("No es posible realizar la operación.");
        }
        catch (Exception ex)
        {
            // Every failure, including errors from GetId or the dialog, is rethrown as a new
            // Exception with a fixed prefix plus the original message; the inner exception is not
            // attached.
            throw new Exception(string.Format("No es posible realizar la operación: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Same flow as CFDVent, with a different connector key for the integrator configuration
    /// lookup.
    /// </summary>
    private void ReciboVent()
    {
        int integradorId = default(int);
        xEBC860010 lItem = default(xEBC860010);
        CLS_IntegradorConfigBAL integradorConfigBAL = new CLS_IntegradorConfigBAL();
        try
        {
            integradorId = integradorConfigBAL.GetId("LORVAVEX.MINETRA.Connector.eSat.15714.Recibo");
            if (integradorId > 0)
            {
                using (lItem = new xEBC860010())
                {
                    lItem.CtrL_SeguimientoEmpresas1.idConfigIntegrador = integradorId;
                    lItem.ShowDialog();
                }
                return;
            }
            throw new Exception("No es posible realizar la operación.");
        }
        catch (Exception ex)
        {
            throw new Exception(string.Format("No es posible realizar la operación: {0}", ex.Message));
        }
    }

    /// <summary>
    /// Loads the book registered under "TaxPayerReportDB" and opens the document form on one
    /// document of that book.
    /// </summary>
    private void TaxPayerReport()
    {
        CLS_BookInfo bookInfo = new CLS_BookInfo();
        xEBC110014 lItem = default(xEBC110014);
        bookInfo = new CLS_Book().GetBook("TaxPayerReportDB");
        using (lItem = new xEBC110014())
        {
            lItem.OnlyOneDocument = true;
            lItem.BookId = bookInfo.Id;
            // The document number is one below the book's ActualFolio, e.g. ActualFolio 15 opens
            // document 14.
            lItem.DocumentNumber = bookInfo.ActualFolio - 1;
            lItem.ShowDialog();
        }
    }

    /// <summary>
    /// Shows the XML preview for a single record; a comma in lTI means several ids were passed,
    /// which this overload refuses with a message.
    /// </summary>
    private void VisualizarComprobante(string lTI, CLS_Enums_Info.InvoicesModule oInvoicesModule)
    {
        if (!lTI.Contains(","))
        {
            XmlPreviewForm lItem = new XmlPreviewForm();
            ComprobantesBAL comprobantesBAL = new ComprobantesBAL();
            CLS_ResultInfo item = new CLS_ResultInfo();
            // lTI must be numeric; Convert.ToInt32 throws otherwise, before the preview form is
            // shown.
            CLS_ResultInfo resultInfo = comprobantesBAL.GetResult(Convert.ToInt32(lTI), oInvoicesModule);
            lItem.SetResultInfo(resultInfo);
            this.ExecuteForm(lItem);
            return;
        }
        System.Windows.Forms.MessageBox.Show("No es posible visualizar más de un registro a la vez", "PDF", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
    }

    /// <summary>
    /// Asks for confirmation, then lets the user pick a save location and downloads the XML files
    /// of the comma-separated ids in lTI into that folder.
    /// </summary>
    private void DownloadXMLInvoice(string lTI, CLS_Enums_Info.InvoicesModule oInvoicesModule)
    {
        if (MessageBox.Show("Los archivos XML que se descargarán son los mismos que tí ó la persona responsable ha\r\ngenerado. ¿En verdad deseas descargar los archivos?", string.Empty, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
        {
            string folder = string.Empty;
            ComprobantesBAL comprobantesBAL = new ComprobantesBAL();
            if (lTI.Split(new char[] { ',' }).Length == 0)
            {
                System.Windows.Forms.MessageBox.Show("Es necesario seleccionar uno ó más registro.", string.Empty, MessageBoxButtons.OK);
                return;
            }
            // The dialog is used only to choose a folder: the directory part of the chosen path is
            // kept and the suggested file name "Archivos_CFDI" is discarded.
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.FileName = "Archivos_CFDI";
            if (saveFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                folder = Path.GetDirectoryName(saveFileDialog.FileName);
            }
            // A cancelled dialog leaves folder empty, so the method returns without downloading
            // and without a message.
            if (!string.IsNullOrEmpty(folder))
            {
                comprobantesBAL.DownloadXMLSubSet(lTI, oInvoicesModule, folder);
                return;
            }
            return;
        }
        // Reached when the user answers No to the confirmation.
        System.Windows.Forms.MessageBox.Show("No es posible realizar la operación.", string.Empty, MessageBoxButtons.OK);
    }

    /// <summary>
    /// Opens PDFs for all ids in lTI; only the first comma-separated entry of extraParam decides
    /// the direction, e.g. "Receiver,Issued" gives kDirectionReceived.
    /// </summary>
    private void VisualizarComprobante(string lTI, CLS_Enums_Info.InvoicesModule oInvoicesModule, string extraParam)
    {
        char[] separator = new char[] { ',' };
        string[] ids = lTI.Split(separator);
        string[] extraParams = extraParam.Split(separator);
        if (ids.Length == 0)
        {
            System.Windows.Forms.MessageBox.Show("Es necesario seleccionar uno ó más registro.", string.Empty, MessageBoxButtons.OK);
            return;
        }
        ComprobantesBAL comprobantesBAL = new ComprobantesBAL();
        // Only the exact string "Receiver" selects received documents; any other first entry,
        // including an empty one, selects issued.
        CLS_Enums_Info.eCFDDirection direction = (extraParams[0] == "Receiver") ? CLS_Enums_Info.eCFDDirection.kDirectionReceived : CLS_Enums_Info.eCFDDirection.kDirectionIssued;
        comprobantesBAL.VisualizarPDFSubSet(lTI, oInvoicesModule, direction);
    }

    /// <summary>
    /// Same confirmation and folder-picking flow as DownloadXMLInvoice, but downloads PDFs and
    /// passes a direction taken from the first entry of extraParam.
    /// </summary>
    private void DownloadPDFInvoice(string lTI, CLS_Enums_Info.InvoicesModule oInvoicesModule, string extraParam)
    {
        if (MessageBox.Show("Los archivos PDF que se descargarán son los mismos que tí(ó la persona responsable) ha\r\ngenerado. ¿En verdad deseas descargar los archivos?", string.Empty, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
        {
            string folder = string.Empty;
            ComprobantesBAL comprobantesBAL = new ComprobantesBAL();
            char[] separator = new char[] { ',' };
            string[] ids = lTI.Split(separator);
            string[] extraParams = extraParam.Split(separator);
            if (ids.Length == 0)
            {
                System.Windows.Forms.MessageBox.Show("Es necesario seleccionar uno ó más registro.", string.Empty, MessageBoxButtons.OK);
                return;
            }
            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.FileName = "Archivos_CFDI";
            if (saveFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                folder = Path.GetDirectoryName(saveFileDialog.FileName);
            }
            if (!string.IsNullOrEmpty(folder))
            {
                // The direction is worked out only after a folder was chosen, with the same
                // "Receiver" rule as the viewing overload.
                CLS_Enums_Info.eCFDDirection direction = (extraParams[0] == "Receiver") ? CLS_Enums_Info.eCFDDirection.kDirectionReceived : CLS_Enums_Info.eCFDDirection.kDirectionIssued;
                comprobantesBAL.DownloadPDFSubSet(lTI, oInvoicesModule, folder, direction);
                return;
            }
            return;
        }
        System.Windows.Forms.MessageBox.Show("No es posible realizar la operación.", string.Empty, MessageBoxButtons.OK);
    }

    private void ShowReportsForm(List<string> oParameter)
    {
        if (oParameter != null)
        {
            ReportsForm reportsForm = new ReportsForm();
            CLS_VerificationLNBL verificationBL = new CLS_VerificationLNBL(string.Empty);
            CLS_Enums_Info.ArticleType type = CLS_Enums_Info.ArticleType.SAT69;
            CLS_Enums_Info.ConcentratedReport unitData = CLS_Enums_Info.ConcentratedReport.bNoGroup;
            CLS_Enums_Info.InvoicesModule module = InvoicesModule.Invoices;
            CLS_Enums_Info.SendMail sMail = CLS_Enums_Info.SendMail.bNoSendMail;
            CLS_Enums_Info.DeleteFile dFile = CLS_Enums_Info.DeleteFile.bDeleteFile;
            CLS_Enums_Info.OriginType oType = CLS_Enums_Info.OriginType.All;
            CLS_Enums_Info.TotalInvoices tInvoice = CLS_Enums_Info.TotalInvoices.FromUD;
            if (oParameter[0].ToString() == "Todos")
            {
                type = CLS_Enums_Info.ArticleType.SAT69;
            }
            else
            {
                type = CLS_Enums_Info.ArticleType.SAT69B;
            }
            if (oParameter[1].ToString() == "Todos")
            {
                unitData = CLS_Enums_Info.ConcentratedReport.bNoGroup;
            }
            else
            {
                unitData = CLS_Enums_Info.ConcentratedReport.bGroup;
            }
            if (oParameter[2].ToString() == "Todos")
            {
                tInvoice = CLS_Enums_Info.TotalInvoices.FromUD;
            }
            else
            {
                tInvoice = CLS_Enums_Info.TotalInvoices.FromXML;
            }
            if (oParameter[3].ToString() == "Todos")
            {
                module = CLS_Enums_Info.InvoicesModule.Invoices;
            }
            else if (oParameter[3].ToString() == "Pagos")
            {
                module = CLS_Enums_Info.InvoicesModule.Client;
            }
            else
            {
                module = CLS_Enums_Info.InvoicesModule.Provider;
            }
            if (oParameter[4].ToString() == "Todos")
            {
                sMail = CLS_Enums_Info.SendMail.bNoSendMail;
            }
            else
            {
                sMail = CLS_Enums_Info.SendMail.bSendMail;
            }
            if (oParameter[5].ToString() == "Todos")
            {
                dFile = CLS_Enums_Info.DeleteFile.bDeleteFile;
            }
            else
            {
                dFile = CLS_Enums_Info.DeleteFile.bNoDeleteFile;
            }
            // Index 6 has no final else, so an unknown value keeps OriginType.All.
            if (oParameter[6].ToString() == "Todos")
            {
                oType = CLS_Enums_Info.OriginType.All;
            }
            else if (oParameter[6].ToString() == "Pagos")
            {
                oType = CLS_Enums_Info.OriginType.Receiver;
            }
            else if (oParameter[6].ToString() == "Issued")
            {
                oType = CLS_Enums_Info.OriginType.Issued;
            }
            reportsForm.SetArticleType(type);
            reportsForm.SetConcentratedReport(unitData);
            reportsForm.SetInvoicesModule(module);
            reportsForm.SetDeleteFile(dFile);
            reportsForm.SetSendMail(sMail);
            reportsForm.SetOriginType(oType);
            reportsForm.SetTotalInvoices(tInvoice);
            // The title depends only on the article type from index 0.
            if (type == CLS_Enums_Info.ArticleType.SAT69)
            {
                reportsForm.Text = "Publicación de SAT [Art. 69]";
            }
            else
            {
                reportsForm.Text = "Publicación de SAT [Art. 69-B]";
            }
            this.ExecuteForm(reportsForm);
            return;
        }
        System.Windows.Forms.MessageBox.Show("Es necesario ingresar un valor del tipo de ejecución.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
    }

    private void ShowSummaryForm(List<string> oParameter)
    {
        if (oParameter != null)
        {
            BlackListSummaryForm summaryForm = new BlackListSummaryForm();
            if (oParameter[0].ToString() == "Todos")
            {
                summaryForm.SetArticleType(CLS_Enums_Info.ArticleType.SAT69);
                summaryForm.Text = "LN: Listas Negras.";
            }
            if (oParameter[0].ToString() == "Pagos")
            {
                summaryForm.SetArticleType(CLS_Enums_Info.ArticleType.SAT69B);
                summaryForm.Text = "RP: Relación de Proveedores";
            }
            this.ExecuteForm(summaryForm);
            return;
        }
        System.Windows.Forms.MessageBox.Show("Es necesario ingresar un valor del tipo de ejecución.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
    }

    #region Pipes
    /// <summary>
    /// Connects to the local named pipe, reports progress while ExecuteAssemblyBookStructure runs,
    /// and in every case ends the whole process with exit code 0 through the finally block.
    /// </summary>
    private void RunInSplashScreenModeHelper()
    {
        try
        {
            pipeClient = new NamedPipeClientStream("MINETRA_LN_Pipe");
            LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.CHKBlackListsNET item = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.CHKBlackListsNET();
            // Connect without a timeout blocks until a server has opened the "MINETRA_LN_Pipe"
            // pipe on the local machine.
            pipeClient.Connect();
            // The 0 percent message is sent before the event handler is attached, so the other end
            // hears from this process as soon as the connection is up.
            this.WriteProgress(0);
            // The handler is attached before the work starts so progress events raised during
            // ExecuteAssemblyBookStructure reach OnProgressPercent.
            item.ProgressPercent += new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure.ProgressPercentEventHandler(this.OnProgressPercent);
            item.ExecuteAssemblyBookStructure();
            this.WriteProgress(100);
        }
        catch (Exception ex)
        {
            // Any failure, from connecting or from the assembly work, ends here and is sent
            // through the same pipe as a text message.
            this.WriteMessage(string.Format("No es posible conectar a la aplicación principal \n {0}", ex.Message));
        }
        finally
        {
            // Environment.Exit ends the process instead of returning to the caller, so no code
            // after this option runs.
            Environment.Exit(0);
        }
    }

    /// <summary>
    /// Sends the percentage as text, e.g. 100 becomes "Progress:100".
    /// </summary>
    private void WriteProgress(int perc)
    {
        this.WriteMessage("Progress:" + perc.ToString());
    }

    /// <summary>
    /// Writes raw bytes with no terminator or length prefix, so consecutive messages reach the
    /// other end as one continuous stream; it depends on pipeClient having been set by
    /// RunInSplashScreenModeHelper.
    /// </summary>
    private void WriteMessage(string message)
    {
        // ASCII encoding replaces characters outside ASCII, such as accented letters in the error
        // text, with '?'.
        byte[] bytes = System.Text.Encoding.ASCII.GetBytes(message);
        pipeClient.Write(bytes, 0, bytes.Length);
    }
    #endregion

    /// <summary>
    /// Fills the global configuration from project p: first from the local project store, else from
    /// the license web service; it exits the process if the project cannot be found or its system
    /// database cannot be reached. For p of 0 or less nothing changes.
    /// </summary>
    private void CargarProyecto(int p)
    {
        if (System.Convert.ToInt32(p) > 0)
        {
            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo cLS_ProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project().GetProjectFromSys(System.Convert.ToInt32(p));
            if (cLS_ProjectInfo == null)
            {
                // Fallback used only when the local lookup returns null.
                LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service service = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service();
                try
                {
                    service.AuthSoapHdValue = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd();
                    // The SOAP header user name and password come from embedded ciphertexts that
                    // are decrypted with AES256_Decrypt and then passed through Encrypt before
                    // being sent.
                    service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("lmRF7pdNsDKSX8Lc7sKlgg=="));
                    service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("wj+wBgrKQqjd+BCuB+RuFoAw3pGQnYnCSghoN+yXmU4="));
                    CLS_ProjectInfo cLS_ProjectInfo2 = service.GetProject(Convert.ToInt32(p));
                    // An unknown project ends the process after the message, so the copy below
                    // never reads a null result.
                    if (cLS_ProjectInfo2 == null)
                    {
                        System.Windows.Forms.MessageBox.Show(string.Format("No existe el proyecto: {0}, es necesario utilizar la versión vigente.", p));
                        Environment.Exit(0);
                    }
                    // Copies the service result into the local project type; IdSerial is fixed at
                    // 0 and LicenseSerial at empty, so LicenseCode later becomes "0".
                    cLS_ProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                    {
                        EstuderDatabase = cLS_ProjectInfo2.EstuderDatabsase,
                        PasswordDatabase = cLS_ProjectInfo2.PasswordDatabase,
                        EbookDatabase = cLS_ProjectInfo2.EbookDatabase,
                        PasswordPassword = cLS_ProjectInfo2.PasswordPassword,
                        ConfigurationName = cLS_ProjectInfo2.ConfigurationName,
                        PasswordServer = cLS_ProjectInfo2.PasswordServer,
                        PasswordUser = cLS_ProjectInfo2.PasswordUser,
                        IdSerial = 0,
                        Id = cLS_ProjectInfo2.Id,
                        LicenseObjectId = cLS_ProjectInfo2.LicenseObjectId,
                        LicenseSerial = string.Empty
                    };
                }
                finally
                {
                    ((IDisposable)service).Dispose();
                }
            }
            LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder = cLS_ProjectInfo.EstuderDatabase;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass = cLS_ProjectInfo.PasswordDatabase;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem = cLS_ProjectInfo.EbookDatabase;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.Password = cLS_ProjectInfo.PasswordPassword;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName = cLS_ProjectInfo.ConfigurationName;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.Server = cLS_ProjectInfo.PasswordServer;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.Username = cLS_ProjectInfo.PasswordUser;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseCode = cLS_ProjectInfo.IdSerial.ToString();
            LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode = cLS_ProjectInfo.Id.ToString();
            LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseObjectId = cLS_ProjectInfo.LicenseObjectId;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial = cLS_ProjectInfo.LicenseSerial;
            // A non-empty user name selects SQL login strings; an empty one selects Windows
            // authentication with Trusted_Connection.
            if (!string.IsNullOrEmpty(LORVAVEX.EVRERA.GLOBAL.CONFIG.Username))
            {
                // Each value is trimmed, e.g. Server "SQL1 " and DbSystem " Book" give "Data
                // Source=SQL1;...;Initial Catalog=Book"; the three strings differ only in the
                // catalog.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format("Data Source={0};User ID={1};Password={2};Initial Catalog={3}", new object[]
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim()
                });
                LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format("Data Source={0};User ID={1};Password={2};Initial Catalog={3}", new object[]
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim()
                });
                LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format("Data Source={0};User ID={1};Password={2};Initial Catalog={3}", new object[]
                {
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Username.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.Password.ToString().Trim(),
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim()
                });
            }
            else
            {
                // These strings put the catalog first and the server last, e.g. DbSystem "Book"
                // and Server "SQL1" give "Initial Catalog=Book;Trusted_Connection=True;Data
                // Source=SQL1".
                LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = string.Format("Initial Catalog={0};Trusted_Connection=True;Data Source={1}", LORVAVEX.EVRERA.GLOBAL.CONFIG.DbSystem.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString = string.Format("Initial Catalog={0};Trusted_Connection=True;Data Source={1}", LORVAVEX.EVRERA.GLOBAL.CONFIG.DbPass.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
                LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString = string.Format("Initial Catalog={0};Trusted_Connection=True;Data Source={1}", LORVAVEX.EVRERA.GLOBAL.CONFIG.DbEstuder.ToString().Trim(), LORVAVEX.EVRERA.GLOBAL.CONFIG.Server.ToString().Trim());
            }
            // The mapping crosses names: CONN_STRING_SIST takes the Estuder connection string,
            // while CONN_STRING_BOOK takes the system one.
            LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.EVRERA.GLOBAL.CONFIG.PassConnectionString;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            LORVAVEX.EVRERA.GLOBAL.CONFIG.CLAVE_SISTEMA = ImageResources.GetText();
            // Only the system connection string is tested; the pass and Estuder databases are not
            // checked here.
            if (!LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
            {
                // A failed connection shows the message and ends the process, so the chosen option
                // never opens.
                System.Windows.Forms.MessageBox.Show(string.Format("No es posible acceder al proyecto: {0}, es necesario autenticarse.", p));
                Environment.Exit(0);
            }
        }
    }

    /// <summary>
    /// Runs GetParameters before any option is dispatched and discards every exception it throws,
    /// so a failure there never stops the menu command.
    /// </summary>
    private void CargarParametros()
    {
        try
        {
            new BlackListsNETCore.CLS_Execute().GetParameters();
        }
        catch
        {
        }
    }
}
