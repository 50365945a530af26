using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;

public sealed partial class ReportsForm : eBookGeneralRibbonForm
{
    // Declaración de Variables
    DataTable dtTable;
    DataSet ds;
    DataSet ds2;
    private CTRL_LoadingSplash loadingSplash;
    private CLS_VerificationLNBL clsBlackListsNET;

    #region Tipo
    /// <summary>
    /// Until SetArticleType is called this holds the enum's default value, and it is passed
    /// unchanged into every core call. The same holds for the other settings below.
    /// </summary>
    CLS_Enums_Info.ArticleType TYPE;
    /// <summary>
    /// Tipo de Artículo
    /// </summary>
    public CLS_Enums_Info.ArticleType GetArticleType()
    {
        return TYPE;
    }
    /// <summary>
    /// Parámetro - Establece el Tipo de Artículo
    /// </summary>
    /// <param name="pType">Tipo de Artículo</param>
    public void SetArticleType(CLS_Enums_Info.ArticleType pType)
    {
        this.TYPE = pType;
    }
    #endregion

    #region ReportType
    CLS_Enums_Info.ConcentratedReport ReportTYPE;
    /// <summary>
    /// Tipo de Reporte
    /// </summary>
    public CLS_Enums_Info.ConcentratedReport GetConcentratedReport()
    {
        return ReportTYPE;
    }
    /// <summary>
    /// Parámetro - Establece el Tipo de Reporte
    /// </summary>
    /// <param name="pReportTYPE">Tipo de Reporte</param>
    public void SetConcentratedReport(CLS_Enums_Info.ConcentratedReport pReportTYPE)
    {
        this.ReportTYPE = pReportTYPE;
    }
    #endregion

    #region Module
    CLS_Enums_Info.InvoicesModule Module;
    /// <summary>
    /// Módulo del Reporte a Generar 
    /// </summary>
    /// <returns>Módulo a Generar</returns>
    public CLS_Enums_Info.InvoicesModule GetInvoicesModule()
    {
        return Module;
    }
    /// <summary>
    /// Parámetro - Establece el Módulo del Reporte a Generar 
    /// </summary>
    /// <param name="pModule">Módulo del Reporte a Generar </param>
    public void SetInvoicesModule(CLS_Enums_Info.InvoicesModule pModule)
    {
        this.Module = pModule;
    }
    #endregion

    #region Enviar Mail
    CLS_Enums_Info.SendMail SendMail;
    /// <summary>
    /// Enviar Correo?
    /// </summary>
    /// <returns>Indica si se envía o no por Correo</returns>
    public CLS_Enums_Info.SendMail GetSendMail()
    {
        return SendMail;
    }
    /// <summary>
    /// Parámetro - Establece si se debe enviar el reporte por correo
    /// </summary>
    /// <param name="pSendMail">Se enviará el correo con el Reporte?</param>
    public void SetSendMail(CLS_Enums_Info.SendMail pSendMail)
    {
        this.SendMail = pSendMail;
    }
    #endregion

    #region Delete File
    CLS_Enums_Info.DeleteFile DeleteFile;
    /// <summary>
    /// Borrar Archivo?
    /// </summary>
    /// <returns>Indica si se borra el archivo generado</returns>
    public CLS_Enums_Info.DeleteFile GetDeleteFile()
    {
        return DeleteFile;
    }
    /// <summary>
    /// Parámetro - Borrar Archivo?
    /// </summary>
    /// <param name="pDeleteFile">Indica si se borra el archivo generado</param>
    public void SetDeleteFile(CLS_Enums_Info.DeleteFile pDeleteFile)
    {
        this.DeleteFile = pDeleteFile;
    }
    #endregion

    #region OriginType
    CLS_Enums_Info.OriginType OriginType;
    /// <summary>
    /// Origen de los Datos
    /// </summary>
    /// <returns>Origen de los Datos a Generar</returns>
    public CLS_Enums_Info.OriginType GetOriginType()
    {
        return OriginType;
    }
    /// <summary>
    /// Parámetro - Establece el Origen de los Datos a Generar
    /// </summary>
    /// <param name="pOriginType">Origen de los Datos a Generar</param>
    public void SetOriginType(CLS_Enums_Info.OriginType pOriginType)
    {
        this.OriginType = pOriginType;
    }
    #endregion

    #region TotalInvoices
    CLS_Enums_Info.TotalInvoices dTotalInvoices;
    /// <summary>
    /// Total de Facturas a Buscar
    /// </summary>
    /// <returns>Enum con la Cantidad de Facturas a Buscar</returns>
    public CLS_Enums_Info.TotalInvoices GetTotalInvoices()
    {
        return dTotalInvoices;
    }
    /// <summary>
    /// Parámetro - Establece el Total de Facturas a Buscar
    /// </summary>
    /// <param name="pTotalInvoices">Enum con la Cantidad de Facturas a Buscar</param>
    public void SetTotalInvoices(CLS_Enums_Info.TotalInvoices pTotalInvoices)
    {
        dTotalInvoices = pTotalInvoices;
    }
    #endregion

    // Constructor que carga los Componentes.
    public ReportsForm()
        :base()
    {          
        InitializeComponent();
    }

    //Metodos       

    //Load
    private void ReportsForm_Load(object sender, EventArgs e)
    {
        // The status bar shows the form's Name, as set in the designer, rather than its title
        // text.
        this.FormNameBarStaticItem.Caption = this.Name;
        // Inicializa los objetos 
        loadingSplash = new CTRL_LoadingSplash(this);
        // Order matters: the splash, the core object and the callback handler must all exist
        // before the first run, because the first callbacks show the splash and fill the grid.
        var process = Getprocesoproceso_lorvavex();
        // Inicializa nuestro objeto de LNBL
        clsBlackListsNET = new CLS_VerificationLNBL(process, string.Empty);
        // Inicializamos el evento CallBack del Hilo
        clsBlackListsNET.OnCallback += ClsBlackListsNET_OnCallback;
        // Realizamos el metodo para las Excepciones
        ExecuteExceptionHandling();
    }
            
    //Click en el boton de Actualizar
    private void refreshButton_ItemClick(object sender, ItemClickEventArgs e)
    {
        ExecuteExceptionHandling();
    }

    // Este método muestra los mensajes que se indican realizar en el Core
    private void ClsBlackListsNET_OnCallback(object sender, CLS_BackgroundResponseInfo e)
    {
        try
        {
            // The step names are matched exactly, and any step not listed here is ignored.
            switch (e.StepCustom)
            {
                // Ensamblado de la Pantalla de Carga
                case "step_assembly":
                    {
                        // Form events stay off from here until step_hide_split turns them back on,
                        // so the user cannot start another action while the splash is showing.
                        this.bEnableEvents = false;
                        // Muestra Control de espera.
                        loadingSplash.Show(e.MssgGral, e.MssgDet);
                        break;
                    }
                // Cargamos la información del Reporte
                case "step_table":
                    {
                        // Asigna el valor al origen de datos de la Lista de reportes existentes
                        this.clsConsolidatedPayments.DataSource = e.TableValue;
                        this.clsConsolidatedPayments.RefreshDataSource();
                        List<object> objList = new List<object>();
                        objList = e.ObjList;
                        // The callback list is read by position: item 0 becomes ds and item 1
                        // becomes ds2, and SendMailConcentrado later receives them as ds2 then ds,
                        // so both sides must keep this order.
                        ds = (DataSet)objList[0];
                        ds2 = (DataSet)objList[1];

                        //************************** GroupIndex ****************************************

                        // Asigna el valor del índice del grupo a las columnas para que queden agrupadas
                        clsConsolidatedPaymentsView.Columns["codClient"].GroupIndex = 0;
                        clsConsolidatedPaymentsView.Columns["nameVendor"].GroupIndex = 1;
                        clsConsolidatedPaymentsView.Columns["paymentPeriod"].GroupIndex = 2;

                        // Without expanding, the grid would show only collapsed group rows.
                        clsConsolidatedPaymentsView.ExpandAllGroups();
                        break;
                    }
                // Proceso terminado
                case "step_map_end":
                    {
                        // Asiganción de información en pantalla
                        this.loadingSplash.SetProgressValue(100);
                        // Actualiza
                        this.loadingSplash.Refresh();
                        // Duerme un segundo.
                        System.Threading.Thread.Sleep(1000);
                        // Envía mensaje de proceso terminado.
                        MessageBox.Show("Proceso terminado.",
                            "Información",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information);
                        break;
                    }
                // Ocultar Splash y habilitar Eventos de Formulario
                case "step_hide_split":
                    {
                        // This step re-enables the events that step_assembly turned off, so it has
                        // to arrive after every run, including runs that fail.
                        this.bEnableEvents = true;
                        this.loadingSplash.Hide();
                        break;
                    }
                // Información general devuelta por LNBL
                case "step_mssg_inf":
                    {
                        MessageBox.Show(e.MssgGral,
                                        "Información",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Information);
                        break;
                    }
                // Información de un error devuelta por LNBL
                case "step_mssg_error":
                    {
                        MessageBox.Show(e.MssgGral,
                                        "Información",
                                        MessageBoxButtons.OK,
                                        MessageBoxIcon.Error);
                        break;
                    }
            }
        }
        catch (Exception ex)
        {
            // An exception in any step is only shown to the user. It does not reach the core's
            // thread or stop later callbacks.
            MessageBox.Show(ex.Message,
                            "Información",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error);
        }
    }

    //Click en el boton de Correo
    private void sendMailButton_ItemClick(object sender, ItemClickEventArgs e)
    {
        // Mail and Excel both need at least one row in the grid view; an empty grid gets only a
        // notice.
        if (clsConsolidatedPaymentsView.RowCount > 0)
        {
            if (MessageBox.Show("¿Enviar por correo electrónico el Reporte de Facturación?",
                                 "¿Enviar por Correo?",
                                 MessageBoxButtons.YesNo,
                                 MessageBoxIcon.Question) == DialogResult.Yes)
            {
                SettingsForm pform = new SettingsForm();
                // Closing the settings dialog without accepting it sends nothing.
                if (pform.ShowDialog() != DialogResult.OK)
                {
                    pform.Dispose();
                    this.bEnableEvents = true;
                    return;
                }

                string mailTo = pform.emailEdit.Text;
                string pathAttachment = pform.confirmEdit.Text;
                pform.Dispose();
                // The core object is shared by every action on this screen, so these three flags
                // are set again before each call. They agree with the values in
                // Getprocesoproceso_lorvavex.
                clsBlackListsNET.SetIsAuto(false);
                clsBlackListsNET.SetWithForm(true);
                clsBlackListsNET.SetWithServer0(false);
                //llamamos el método para enviar el reporte concentrado
                clsBlackListsNET.SendMailConcentrado(GetArticleType(), GetConcentratedReport(),
                                                    GetInvoicesModule(), ds2, ds,
                                                    CLS_Enums_Info.SendMail.Send,
                                                    GetDeleteFile(), mailTo, pathAttachment, CLS_Enums_Info.SendForm.From_LNBL,
                                                    GetTotalInvoices());
            }
            else
            {
                // Declining the mail question leaves the form with events enabled.
                this.bEnableEvents = true;
                return;
            }
        }
        else
        {
            MessageBox.Show("No hay registros a Reportar.", "Correo", MessageBoxButtons.OK);
        }
    }

    //Click en el boton de Excel
    private void excelButton_ItemClick(object sender, ItemClickEventArgs e)
    {
        if (clsConsolidatedPaymentsView.RowCount > 0)
        {
            string result = CLS_Excel.ExportAndOpenExcelFile(clsConsolidatedPayments);
        }
        else
        {
            MessageBox.Show("No hay registros a Exportar.", "¡Atención!", MessageBoxButtons.OK);
        }
    }

    // Configuración de Proceso de Auditoría
    private CLS_LorvavexProcess_Info Getprocesoproceso_lorvavex()
    {
        // ISAUTO false, SERVER0 false and FORM true match the SetIsAuto, SetWithServer0 and
        // SetWithForm calls made before each run.
        var process = new CLS_LorvavexProcess_Info()
        {
            Id = 1,
            PROCESSID = "f5e70dca-11a2-4a6b-b5df-63b9349f031a",
            MODULE = "Reporte de Bancos",
            NAME = "Reporte de Concentrado",
            DESCRIPTION = "Reporte de Concentrado",
            ISAUTO = false,
            SERVER0 = false,
            FORM = true,
            SERVER0IP = "10.100.0.110",
            SERVER0PORT = 3578
        };
        return process;
    }

    // Metodo para Ejecutar la funcionalidad de la Pantalla
    private void ExecuteExceptionHandling()
    {
        // Creamos el Objeto de CompanySelectionForm que va a retornar en el DataTable los valores que lleva
        CompanySelectionForm newFiltersDate = new CompanySelectionForm();
        newFiltersDate.ShowDialog();
        // Reasignar siempre el valor
        this.dtTable = newFiltersDate.SelectionTable;
        bool selectionConfirmed = newFiltersDate.SelectionConfirmed;
        newFiltersDate.Dispose();

        // Si el valor es True, es porque hay Filtros de Fechas Válidas
        if (selectionConfirmed)
        {
            // Si hay resultados
            if (dtTable.Rows.Count > 0)
            {
                // Clearing the grid and both datasets first keeps rows from an earlier run from
                // being shown or mailed if the new run sends no step_table.
                this.clsConsolidatedPayments.DataSource = null;
                ds = new DataSet();
                ds2 = new DataSet();
                // Asignamos los Parámetros en el CLS_VerificationLNBL
                this.clsBlackListsNET.DsConcentrado = new DataSet();
                this.clsBlackListsNET.DsFacturas = new DataSet();
                this.clsBlackListsNET.dtConcentrado = new DataTable();
                this.clsBlackListsNET.DT_Result_Concentrado = new DataTable();
                this.clsBlackListsNET.SetIsAuto(false);
                this.clsBlackListsNET.SetWithForm(true);
                this.clsBlackListsNET.SetWithServer0(false);

                // Nothing is returned here; the grid, ds and ds2 are filled only when the core
                // raises step_table through OnCallback.
                this.clsBlackListsNET.ReporteConcentradoXDivision(GetArticleType(), GetConcentratedReport(),
                                                                    GetInvoicesModule(), this.dtTable, this.GetSendMail(),
                                                                    this.GetDeleteFile(), this.GetOriginType(),
                                                                    this.GetTotalInvoices());

            }
            else
            {
                // A confirmed selection with no rows gets the same message as an unconfirmed one.
                // In both cases no run starts and the grid keeps its current contents.
                MessageBox.Show("¡Error en los Parámetros al Buscar Facturas, favor de verificar los Datos a Consultar!",
                                "Error",
                                MessageBoxButtons.OK);
                return;
            }
        }
        else   // El resultado llega nulo, porque no se Envían las fechas para hacer la consulta
        {
            MessageBox.Show("¡Error en los Parámetros al Buscar Facturas, favor de verificar los Datos a Consultar!",
                            "Error",
                            MessageBoxButtons.OK);
            return;
        }
    }

}
