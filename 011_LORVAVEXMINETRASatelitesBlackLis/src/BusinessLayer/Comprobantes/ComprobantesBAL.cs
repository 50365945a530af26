/*
 * Runs the screens for payment-related invoices (comprobantes). It lists related invoices, writes
 * their stored XML to files and renders Crystal Reports PDFs for preview or export. The
 * grid-driven methods run on a worker thread handed to a CLS_BackgroundCallBack. They report
 * progress as CLS_BackgroundResponseInfo events, and Background_GralCallBack passes these on to
 * OnCallback only while the process settings have FORM set. Errors gather in ErrorList until
 * StopByError sends them out and empties the list. The SubSet methods take a comma-separated ID
 * string and report through a DevExpress wait form and message boxes; the rest registers subset
 * configuration, external process entries and toolbar buttons for the AuditaNET or Guardata
 * module.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;

using CrystalDecisions.CrystalReports.Engine;

using DevExpress.XtraSplashScreen;

using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Business.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Funciones;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Comprobantes
{
    /// <summary>
    /// Lógica de negocio de Comprobantes
    /// </summary>
    public class ComprobantesBAL
    {
        #region Variables
        /// <summary>
        /// Data-access object behind every read in this class: related-invoice lists, single
        /// invoice results and SAT seals. One instance serves all calls on this object, including
        /// those made from worker threads.
        /// </summary>
        private ComprobantesDAL bc = new ComprobantesDAL();

        /// <summary>
        /// Signature of OnCallback: the sender is this object and the payload is the response info
        /// taken from the background event.
        /// </summary>
        public delegate void Callback(object sender, CLS_BackgroundResponseInfo e);

        /// <summary>
        /// Raised from Background_GralCallBack for each forwarded progress or result event. It is
        /// invoked directly, without a null check, so a handler has to be attached before any
        /// FORM-mode work starts firing events.
        /// </summary>
        public event Callback OnCallback;

        /// <summary>
        /// Background runner created in SetThread. The Start methods hand it their worker threads,
        /// and every worker reports through its FireEvent, whose events come back in
        /// Background_GralCallBack.
        /// </summary>
        protected CLS_BackgroundCallBack callback;
        #region ProcessIDs

        /// <summary>
        /// These process names label the subset process entries and are also the Prompt key that
        /// AddBotonesVisualesToSubsetFacturas searches by. Changing one means existing buttons no
        /// longer match, and new ones get created beside them.
        /// </summary>
        public string Proc_VerXML = "VERXML";
        public string Proc_DescargarXML = "DESCXML";
        public string Proc_VerPDF = "VERPDF";
        public string Proc_DescargarPDF = "DESCPDF";
        public string Proc_PagosRelacionados = "PAGOSREL";

        /// <summary>
        /// Identificador del Subconjunto del Job de Facturación por Pagos Auditanet
        /// </summary>
        public const string m_DefaultSubsetCodeFactByPagAuditaNET = "SubSetFactByPagosAuditaNET_LN";

        /// <summary>
        /// Identificador del Subconjunto del Job de Facturación por Pagos Guardata
        /// </summary>
        public const string m_DefaultSubsetCodeFactByPagGuardata = "SubSetFactByPagosGuardata_LN";

        /// <summary>
        /// ParamVerXml_Aud
        /// </summary>
        public const string ParamVerXml_Aud = "VERXMLAUD";

        /// <summary>
        /// ParamVerXml_Gda
        /// </summary>
        public const string ParamVerXml_Gda = "VERXMLGDA";

        /// <summary>
        /// ParamDescXml_Aud
        /// </summary>
        public const string ParamDescXml_Aud = "DESCXMLAUD";

        /// <summary>
        /// ParamDescXml_Gda
        /// </summary>
        public const string ParamDescXml_Gda = "DESCXMLGDA";

        /// <summary>
        /// ParamVerPDF_Aud
        /// </summary>
        public const string ParamVerPDF_Aud = "VERPDFAUD";

        /// <summary>
        /// ParamVerPDF_Gda
        /// </summary>
        public const string ParamVerPDF_Gda = "VERPDFGDA";

        /// <summary>
        /// ParamDescPDF_Aud
        /// </summary>
        public const string ParamDescPDF_Aud = "DESCPDFAUD";

        /// <summary>
        /// ParamDescPDF_Gda
        /// </summary>
        public const string ParamDescPDF_Gda = "DESCPDFGDA";

        /// <summary>
        /// ParamPagos_Aud
        /// </summary>
        public const string ParamPagos_Aud = "PAGOS_AUD";

        /// <summary>
        /// ParamPagos_Gda
        /// </summary>
        public const string ParamPagos_Gda = "PAGOS_GDA";
        #endregion
        #region Properties

        /// <summary>
        /// Backing field for LorvavexProcess, null until GetProcess or SetProcess fills it. Its
        /// FORM flag decides whether the Start methods do anything and whether events reach
        /// OnCallback.
        /// </summary>
        private CLS_LorvavexProcess_Info be;
        /// <summary>
        /// Información del Proceso
        /// </summary>
        public virtual CLS_LorvavexProcess_Info LorvavexProcess
        {
            get { return this.be; }
            set { this.be = value; }
        }

        /// <summary>
        /// Backing field for ErrorList. It stays null until AddError or StopByError creates it, so
        /// other readers may see null. Messages pile up across calls until StopByError or
        /// DownloadXMLSubSet clears them.
        /// </summary>
        private List<string> bf;
        /// <summary>
        /// Lista de Mensajes de Error en el Proceso
        /// </summary>
        public List<string> ErrorList
        {
            get { return this.bf; }
            set { this.bf = value; }
        }
        #endregion
        #endregion

        #region Metodos
        /// <summary>
        /// Constructor
        /// </summary>
        public ComprobantesBAL()
        {
            // The parameterless path fills in built-in default settings whose FORM is false. With
            // this constructor the FORM-gated Start methods do nothing and no events are forwarded
            // until LorvavexProcess is replaced through its setter.
            this.GetProcess();
            // SetThread gives the object its background callback; both constructors call it
            // because every Start method and StopByError go through this.callback.
            this.SetThread();
        }
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_LorvavexProcess">Proceso</param>
        public ComprobantesBAL(CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            // Copies the caller's settings field by field instead of keeping the reference, so
            // later edits to the argument are not seen here. A null argument leaves a fresh info
            // object whose FORM holds the bool default, false.
            this.SetProcess(_LorvavexProcess);
            this.SetThread();
        }

        /// <summary>
        /// Agrega una Relación de Pagos al Comprobante Actual
        /// </summary>
        public virtual void LoadPayment(DataTable dt, string UUID)
        {
            // Work starts only in FORM mode; otherwise the call returns without raising any event.
            // The filtering runs on its own thread given to the background callback, and its
            // result comes back as LoadGrid and StopForm events, not as a return value.
            if (LorvavexProcess != null && LorvavexProcess.FORM)
            {
                this.callback.RunMethod(new System.Threading.Thread(delegate ()
                {
                    this.LoadPaymentArticulo(dt, UUID);
                }));
            }
        }

        /// <summary>
        /// Agrega un Error al Proceso
        /// </summary>
        /// <param name="_error">Error que se Agrega</param>
        public virtual void AddError(string _error)
        {
            // Creates the list on first use, so callers never need to set up ErrorList before
            // adding messages.
            if (this.ErrorList == null)
            {
                this.ErrorList = new List<string>();
            }

            // Duplicates are kept; each call adds one line to the text that StopByError later
            // builds.
            this.ErrorList.Add(_error);
        }

        /// <summary>
        /// Termina el Proceso por un Error
        /// </summary>
        public virtual void StopByError()
        {
            // The list is created here too, so the join below works even when no error was ever
            // added, giving an empty message.
            if (this.ErrorList == null)
            {
                this.ErrorList = new List<string>();
            }

            // Two events go out in order: a start marker first, then a stop marker that carries
            // the collected messages.
            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "StopByError_Start_LN"
            });

            // Pending messages are joined one per line: for errors A and B, MssgGral holds A, a
            // line break, then B.
            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "StopByError_Stop_LN",
                MssgGral = string.Join(Environment.NewLine, this.ErrorList),
            });

            // Clearing after sending keeps the same messages from showing again the next time this
            // object fails.
            this.ErrorList.Clear();
        }

        #region Web Services

        /// <summary>
        /// Obtiene la Configuración del Proceso
        /// </summary>
        public virtual void GetProcess()
        {
            // Defaults are built only when no process is set yet, so a value assigned earlier is
            // never overwritten by this method.
            try
            {
                if (LorvavexProcess == null)
                {
                    CLS_LorvavexProcess_BAL sci_BAL = new CLS_LorvavexProcess_BAL();

                    // Built-in settings used when no process was supplied. FORM is false here,
                    // which keeps the form-oriented Start methods inactive for objects made with
                    // the parameterless constructor.
                    LorvavexProcess = new CLS_LorvavexProcess_Info
                    {
                        Id = 1,
                        PROCESSID = "GuardataDescargaMasiva_LN",
                        MODULE = "Guardata4",
                        NAME = "GuardataDescargaMasiva_Nom_LN",
                        DESCRIPTION = "GuardataDescargaMasiva_Desc_LN",
                        ISAUTO = true,
                        SERVER0 = false,
                        FORM = false,
                        SERVER0IP = "10.10.100.214",
                        SERVER0PORT = 3578
                    };
                }
            }
            catch (Exception ex)
            {
                // A failure while building the defaults is recorded and reported through
                // StopByError rather than thrown out of the constructor.
                this.AddError(string.Format("No se pudo localizar el identificador de la configuración del proceso con los siguientes errores: {0}.", ex.Message));
                this.StopByError();
                return;
            }
        }

        /// <summary>
        /// Establece la propiedad de CLS_LorvavexProcess_Info
        /// </summary>
        /// <param name="_LorvavexProcess">CLS_LorvavexProcess_Info</param>
        public virtual void SetProcess(CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            // The target object is created on demand, so the field copy below always has somewhere
            // to write.
            if (this.LorvavexProcess == null)
            {
                LorvavexProcess = new CLS_LorvavexProcess_Info();
            }

            // With a null argument nothing is copied, and the existing or freshly created values
            // stay as they are.
            if (_LorvavexProcess != null)
            {
                LorvavexProcess.Id = _LorvavexProcess.Id;
                LorvavexProcess.PROCESSID = _LorvavexProcess.PROCESSID;
                LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                LorvavexProcess.NAME = _LorvavexProcess.NAME;
                LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                LorvavexProcess.SERVER0 = _LorvavexProcess.SERVER0;
                LorvavexProcess.FORM = _LorvavexProcess.FORM;
                LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }

        /// <summary>
        /// Inicia el Formulario de Busqueda de Comprobantes por Emisor/Receptor
        /// </summary>
        /// <param name="RFC">RFC del Emisor/Receptor</param>
        /// <param name="Origin">Origen del Comprobante</param>
        /// <param name="Module">Integrador que está usando</param>
        public virtual void StartForm(string RFC, string Origin, CLS_Enums_Info.InvoicesModule Module)
        {
            // The query runs only in FORM mode; its DataSet reaches the form later in a ResultFORM
            // event rather than as a return value.
            if (LorvavexProcess != null && LorvavexProcess.FORM)
            {
                this.callback.RunMethod(new System.Threading.Thread(delegate ()
                {
                    this.GetRelatedInvoicesByRFCAandOrigin(RFC, Origin, Module);
                }));
            }
        }
        /// <summary>
        /// Inicia la Descarga Masiva de Comprobantes de Emisor/Receptor
        /// </summary>
        /// <param name="TempGridCheckMark">Tabla de Origen</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="savePath">Ruta a guardar los archivos</param>
        public virtual void StartDownloadXML(GridCheckBoxRowSelector TempGridCheckMark, CLS_Enums_Info.InvoicesModule Module, string savePath)
        {
            // Same FORM gate as the other Start methods. The worker reads the selection object
            // passed in here, so the selection it sees is the one at the moment the worker reads
            // it.
            if (LorvavexProcess != null && LorvavexProcess.FORM)
            {
                this.callback.RunMethod(new System.Threading.Thread(delegate ()
                {
                    this.DownloadXML(TempGridCheckMark, Module, savePath);
                }));
            }
        }

        /// <summary>
        /// Unlike the other Start methods this one has no FORM gate: each of the three branches
        /// queues the same DownloadXMLSubSet call. It therefore runs whether the process is null,
        /// in FORM mode or not, and its worker reports through a wait form and message boxes rather
        /// than callback events.
        /// </summary>
        public virtual void StartDownloadXMLSubSet(string IDs, CLS_Enums_Info.InvoicesModule Module, string savePath)
        {
            if (LorvavexProcess != null)
            {
                if (LorvavexProcess.FORM)
                {
                    this.callback.RunMethod(new System.Threading.Thread(delegate ()
                    {
                        this.DownloadXMLSubSet(IDs, Module, savePath);
                    }));
                }
                else
                {
                    this.callback.RunMethod(new System.Threading.Thread(delegate ()
                    {
                        this.DownloadXMLSubSet(IDs, Module, savePath);
                    }));
                }
            }
            else
            {
                this.callback.RunMethod(new System.Threading.Thread(delegate ()
                {
                    this.DownloadXMLSubSet(IDs, Module, savePath);
                }));
            }
        }
        /// <summary>
        /// Inicia la Visualización del Comprobante en Formato PDF
        /// </summary>
        /// <param name="TempGridCheckMark">Tabla de Origen</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="Direction">Dirección del Comprobante</param>
        public virtual void StartViewPDF(GridCheckBoxRowSelector TempGridCheckMark, CLS_Enums_Info.InvoicesModule Module, CLS_Enums_Info.eCFDDirection Direction)
        {
            // Preview runs only in FORM mode; the worker ends by sending the report id and its
            // parameters in a ReportForm event.
            if (LorvavexProcess != null && LorvavexProcess.FORM)
            {
                this.callback.RunMethod(new System.Threading.Thread(delegate ()
                {
                    this.VisualizarPDF(TempGridCheckMark, Module, Direction);
                }));
            }
        }
        /// <summary>
        /// Inicia la Descarga Masiva de Comprobantes en Formato PDF de Emisor/Receptor
        /// </summary>
        /// <param name="TempGridCheckMark">Tabla de Origen</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="savePath">Ruta a guardar los archivos</param>
        /// <param name="Direction">Dirección del Comprobante</param>
        public virtual void StartDownLoadPDF(GridCheckBoxRowSelector TempGridCheckMark, CLS_Enums_Info.InvoicesModule Module, string savePath, CLS_Enums_Info.eCFDDirection Direction)
        {
            // Export runs only in FORM mode; each selected row becomes one PDF file in savePath.
            if (LorvavexProcess != null && LorvavexProcess.FORM)
            {
                this.callback.RunMethod(new System.Threading.Thread(delegate ()
                {
                    this.DownloadPDF(TempGridCheckMark, Module, savePath, Direction);
                }));
            }
        }

        /// <summary>
        /// Establece las propiedades de CLS_Thread
        /// </summary>
        public virtual void SetThread()
        {
            // A new callback replaces any earlier one, so calling this again drops the old runner
            // together with its subscription.
            this.callback = new CLS_BackgroundCallBack();
            // Every event a worker fires comes back through Background_GralCallBack, which decides
            // whether OnCallback gets it.
            this.callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Background_GralCallBack);
        }

        /// <summary>
        /// Obtiene los Comprobantes Relacionados por RFC del Emisor o Receptor, así como también el Origen del Comprobante
        /// </summary>
        /// <param name="RFC">RFC del Emisor/Receptor</param>
        /// <param name="Origin">Origen del Comprobante</param>
        /// <param name="Module">Integrador que está usando</param>
        public virtual void GetRelatedInvoicesByRFCAandOrigin(string RFC, string Origin, CLS_Enums_Info.InvoicesModule Module)
        {
            bool success;
            DataSet ds;
            try
            {
                // success starts true because the inner overload sets it on both of its paths. A
                // false value means the query failed and its message is already queued in
                // ErrorList.
                success = true;
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = "Iniciando Proceso.", MssgGral = "Iniciando Proceso:" });

                // Calls the ref overload, which catches data errors itself and reports them
                // through the flag and ErrorList instead of throwing.
                ds = this.GetRelatedInvoicesByRFCAandOrigin(RFC, Origin, Module, ref success);

                if (!success)
                {
                    // An empty exception is enough here: the catch ignores it, and StopByError
                    // shows the queued messages instead.
                    throw new Exception();
                }

                // On success the form gets a finished message, then the DataSet in a ResultFORM
                // event, then StopForm.
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = "Proceso Finalizado.", MssgGral = "Iniciando Proceso:" });
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ResultFORM", Obj = ds });
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
            }
            catch (Exception)
            {
                this.StopByError();
            }
            finally
            {
                // The finally block sends StopForm on the error path as well, so the form is told
                // to stop whatever happened.
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
            }
        }

        /// <summary>
        /// Obtiene los Comprobantes Relacionados por RFC del Emisor o Receptor, así como también el Origen del Comprobante
        /// </summary>
        /// <param name="RFC">RFC del Emisor/Receptor</param>
        /// <param name="Origin">Origen del Comprobante</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="_result">Valor por referencia si el proceso fue exitoso</param>
        /// <returns>Lista de Comprobantes Relacionados</returns>
        public virtual DataSet GetRelatedInvoicesByRFCAandOrigin(string RFC, string Origin, CLS_Enums_Info.InvoicesModule Module, ref bool _result)
        {
            try
            {
                // Any exception from the data layer becomes a false flag, a queued message and a
                // null result, so callers must check _result before using the DataSet.
                DataSet result = this.bc.GetRelatedInvoicesByRFCAandOrigin(RFC, Origin, Module);
                _result = true;
                return result;
            }
            catch (Exception ex)
            {
                _result = false;
                this.AddError(string.Format("No se pudo localizar la Lista de Comprobantes Relacionados con los siguientes errores: {0}.", ex.Message));
                return null;
            }
        }

        /// <summary>
        /// Obtiene los Comprobantes por ID
        /// </summary>
        /// <param name="ID">Identificador del Comprobante</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <returns>Comprobante</returns>
        public CLS_ResultInfo GetResult(int ID, CLS_Enums_Info.InvoicesModule Module)
        {
            try
            {
                // Rethrows only the message, so callers get a plain Exception without the original
                // type or stack trace.
                CLS_ResultInfo result = this.bc.GetResult(ID, Module);
                return result;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Obtiene el Sello del SAT
        /// </summary>
        /// <param name="ID">Identificador</param>
        /// <param name="Module">Integrador</param>
        /// <returns>Sello SAT</returns>
        public string GetSelloSAT(int ID, CLS_Enums_Info.InvoicesModule Module)
        {
            try
            {
                // Same rethrow pattern as GetResult. The seal text returned here goes into the QR
                // code built before each PDF is rendered.
                string result = this.bc.GetSelloSAT(ID, Module);
                return result;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Descarga el XML del comprobante en un Folder Seleccionado
        /// </summary>
        /// <param name="TempGridCheckMark">Tabla de Origen</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="savePath">Ruta a guardar los archivos</param>
        public virtual void DownloadXML(GridCheckBoxRowSelector TempGridCheckMark, CLS_Enums_Info.InvoicesModule Module, string savePath)
        {
            int pageSize, page;
            bool success;

            try
            {
                // With nothing selected the body is skipped, and only the StopForm from the
                // finally block is sent.
                if (TempGridCheckMark.SelectedCount > 0)
                {
                    // pageSize holds the selection total for the progress event; page is both the
                    // loop counter and the index passed to GetSelectedRow.
                    pageSize = TempGridCheckMark.SelectedCount;
                    page = 0;
                    while (page < TempGridCheckMark.SelectedCount)
                    {
                        success = true;
                        this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = string.Format("VisualizarPDF_2_LN", page + 1, pageSize), MssgGral = "VisualizarPDF_1_LN" });

                        // Each item waits half a second before it is fetched, so a batch of ten
                        // selected rows spends about five seconds waiting.
                        System.Threading.Thread.Sleep(500);

                        // The Id column is read through the row's DataRowView and converted via
                        // its string form. A row that isn't a DataRowView, or an empty or
                        // non-numeric Id, throws and ends the batch through the catch.
                        int _id = Convert.ToInt32((TempGridCheckMark.GetSelectedRow(page) as DataRowView)["Id"].ToString());

                        DownloadXML(_id, Module, savePath, ref success);

                        // The first failed item stops the loop. Files already written stay on
                        // disk, and StopByError shows the queued message.
                        if (!success)
                        {
                            throw new Exception();
                        }

                        page++;
                    }

                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
                    // Success is reported as StopForm, then ResultFORM with BoolValue true. Only
                    // then is the selection cleared, so a failed batch leaves the rows selected.
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ResultFORM", BoolValue = true });
                    TempGridCheckMark.ClearSelection();
                }
            }
            catch (Exception)
            {
                this.StopByError();
            }
            finally
            {
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
            }
        }
        /// <summary>
        /// Descarga el XML del comprobante en un Folder Seleccionado
        /// </summary>
        /// <param name="ID">Identificador del Comprobante</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="savePath">Ruta a guardar los archivos</param>
        /// <param name="_result">Se establece en falso si el proceso falla</param>
        public void DownloadXML(int ID, CLS_Enums_Info.InvoicesModule Module, string savePath, ref bool _result)
        {
            CLS_ResultInfo cfdiFactura = null;
            string xmlFile;
            try
            {
                cfdiFactura = new CLS_ResultInfo();
                cfdiFactura = this.GetResult(ID, Module);
                // A record without XML counts as a failure, and its UUID is appended to the
                // message so the error list shows which invoice had nothing to write.
                if (cfdiFactura.XML == null)
                {
                    throw new Exception("LaVariableXMLSeEncuentraVacia_LN" + cfdiFactura.UUID);
                }
                XmlDocument _xmlFile = new XmlDocument();
                // Surrounding whitespace is trimmed first. Then each single character the pattern
                // matches is replaced by one space rather than removed, so the text keeps its
                // length after the trim.
                xmlFile = cfdiFactura.XML.Trim();
                xmlFile = Regex.Replace(xmlFile, @"[^\u0009-\u000A-\u000D\u0020-\uD7FF\uE000-\uFFFD]", " ", RegexOptions.None);
                // Files are named RFC_UUID.xml inside savePath: for RFC ABC and UUID U1 the file
                // is ABC_U1.xml. StreamWriter creates the file or overwrites one with the same
                // name, so saving the same invoice twice replaces the earlier copy.
                using (StreamWriter streamWriter = new StreamWriter(Path.Combine(savePath, string.Format("{0}_{1}.xml", cfdiFactura.RFC, cfdiFactura.UUID))))
                {
                    streamWriter.Write(xmlFile);
                }
            }
            catch (Exception ex)
            {
                // Only the failure path touches the flag; a success leaves whatever value the
                // caller passed in, so callers have to start it at true.
                _result = false;
                this.AddError(string.Format("NoSePudoDescargarElXML_LN: {0}.", ex.Message));
            }
        }
        /// <summary>
        /// Visualiza el PDF del comprobante
        /// </summary>
        /// <param name="TempGridCheckMark">Tabla de Origen</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="Direction">Dirección del Comprobante</param>
        public virtual void VisualizarPDF(GridCheckBoxRowSelector TempGridCheckMark, CLS_Enums_Info.InvoicesModule Module, CLS_Enums_Info.eCFDDirection Direction)
        {
            string txt;
            try
            {
                // Nothing happens for an empty selection apart from the StopForm sent in finally.
                if (TempGridCheckMark.SelectedCount > 0)
                {
                    CLS_ReportInfo result = null;
                    CLS_ReportBAL objAccessCrystalReport = new CLS_ReportBAL();
                    ArrayList _parameterArrayList = new ArrayList();
                    txt = string.Empty;
                    // AuditaNET uses its own report and any other module falls back to the
                    // payments report. A missing report definition ends the run before any QR code
                    // is written.
                    if (Module == CLS_Enums_Info.InvoicesModule.AuditaNET)
                    {
                        result = objAccessCrystalReport.GetReport("RPT_AUDASIENTOSCTAPAGOAUDITANET_LN");
                    }
                    else
                    {
                        result = objAccessCrystalReport.GetReport("RPT_FACTPAGOS_LN");
                    }

                    if (result == null)
                    {
                        throw new Exception("NoSeEncontróReporte_LN");
                    }
                    // _id keeps its last value after the loop, so it holds the id of the final
                    // selected row when it is added to the object list below.
                    int _id = 0;
                    int page = 0;
                    int pageSize = TempGridCheckMark.SelectedCount;

                    while (page < TempGridCheckMark.SelectedCount)
                    {
                        this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = string.Format("VisualizarPDF_2_LN", page + 1, pageSize), MssgGral = "VisualizarPDF_1_LN" });

                        _id = Convert.ToInt32((TempGridCheckMark.GetSelectedRow(page) as DataRowView)["Id"].ToString());

                        // Ids are joined with pipes into one report parameter: selecting ids 5, 9
                        // and 12 gives 5|9|12.
                        if (string.IsNullOrEmpty(txt))
                        {
                            txt = _id.ToString();
                        }
                        else
                        {
                            txt = string.Format("{0}|{1}", txt, _id.ToString());
                        }

                        page++;
                    }

                    List<object> _objects = new List<object>();
                    // The whole pipe-joined string is one entry of the parameter list, not one
                    // entry per id.
                    _parameterArrayList.Add(txt);

                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = "VisualizarPDF_4_LN", MssgGral = "VisualizarPDF_1_LN" });

                    CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();
                    CLS_ResultInfo _comprobante = new CLS_ResultInfo();
                    // Splitting the joined text gives the ids back in selection order. Each one
                    // with a result gets a QR code, built from its totals, RFCs, UUID and SAT
                    // seal, before the report event is sent.
                    foreach (string _qrId in txt.Split('|'))
                    {
                        int _idQR = Convert.ToInt32(_qrId);
                        _comprobante = this.GetResult(_idQR, Module);
                        string SelloSAT = this.GetSelloSAT(_idQR, Module);

                        // A null result skips the QR step for that id, but the id stays in the
                        // report parameter.
                        if (_comprobante != null)
                        {
                            qrCodeBAL.BuildAndInsertQRCode(99, _comprobante.Id, _comprobante.Total, _comprobante.TipoDeCambio, _comprobante.VersionCFDI, SelloSAT, _comprobante.RFCEmisor, _comprobante.RFCReceptor, _comprobante.UUID, 2, Direction);
                        }
                    }

                    // ObjList holds, in this order, the report id, the parameter list and the last
                    // selected id. Changing the order changes what sits at each index for the
                    // ReportForm handler.
                    int ITEM_ID = result.Id;
                    _objects.Add(ITEM_ID);
                    _objects.Add(_parameterArrayList);
                    _objects.Add(_id);
                    // StopForm goes first with a form name and BoolValue true, then ReportForm
                    // with the objects. The selection is cleared only after both are sent.
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm", StrValue = "FormReportPagosFact_LN", BoolValue = true });
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ReportForm", ObjList = _objects });
                    TempGridCheckMark.ClearSelection();
                }
            }
            catch (Exception)
            {
                this.StopByError();
            }
            finally
            {
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
            }
        }
        /// <summary>
        /// Descarga el PDF del comprobante en un Folder Seleccionado
        /// </summary>
        /// <param name="TempGridCheckMark">Tabla de Origen</param>
        /// <param name="Module">Integrador que está usando</param>
        /// <param name="savePath">Ruta a guardar los archivos</param>
        /// <param name="Direction">Dirección del Comprobante</param>
        public virtual void DownloadPDF(GridCheckBoxRowSelector TempGridCheckMark, CLS_Enums_Info.InvoicesModule Module, string savePath, CLS_Enums_Info.eCFDDirection Direction)
        {
            int _id;
            int page;
            int pageSize;
            CLS_ReportBAL objAccessCrystalReport;
            CLS_ReportInfo rptReportFact;
            try
            {
                // An empty selection skips the export, and only the StopForm from finally is sent.
                if (TempGridCheckMark.SelectedCount > 0)
                {
                    page = 0;
                    pageSize = TempGridCheckMark.SelectedCount;

                    while (page < TempGridCheckMark.SelectedCount)
                    {
                        this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = string.Format("VisualizarPDF_3_LN", page + 1, pageSize), MssgGral = "VisualizarPDF_1_LN" });

                        _id = Convert.ToInt32((TempGridCheckMark.GetSelectedRow(page) as DataRowView)["Id"].ToString());

                        // The report definition is looked up again for every row, so a missing
                        // report fails on the first row before any file is written.
                        objAccessCrystalReport = new CLS_ReportBAL();
                        if (Module == CLS_Enums_Info.InvoicesModule.AuditaNET)
                        {
                            rptReportFact = objAccessCrystalReport.GetReport("RPT_AUDASIENTOSCTAPAGOAUDITANET_LN");
                        }
                        else
                        {
                            rptReportFact = objAccessCrystalReport.GetReport("RPT_FACTPAGOS_LN");
                        }

                        if (rptReportFact == null)
                        {
                            throw new Exception("NoSeEncontróReporte_LN");
                        }

                        CLS_ResultInfo _comprobante = new CLS_ResultInfo();
                        CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();

                        // A null result skips the row. The counter must advance before continue,
                        // or the loop would fetch the same index forever.
                        _comprobante = this.GetResult(_id, Module);
                        if (_comprobante == null)
                        {
                            page++;
                            continue;
                        }
                        string SelloSAT = this.GetSelloSAT(_id, Module);

                        // The QR row for this invoice is inserted before the report is exported
                        // and deleted right after, so it exists only while this PDF is rendered.
                        qrCodeBAL.BuildAndInsertQRCode(99, _comprobante.Id, _comprobante.Total, _comprobante.TipoDeCambio, _comprobante.VersionCFDI, SelloSAT, _comprobante.RFCEmisor, _comprobante.RFCReceptor, _comprobante.UUID, 2, Direction);

                        // The PDF follows the same RFC_UUID naming as the XML export, with a .pdf
                        // extension, and is written into savePath.
                        string nameFile = string.Format("{0}_{1}.pdf", _comprobante.RFC, _comprobante.UUID);
                        string PDF_SavePath = Path.Combine(savePath, nameFile);
                        // The .rpt file is located in the Reports folder under the application's
                        // startup directory, by the report id.
                        string RptFilePath = objAccessCrystalReport.GetRPTFilePath(Path.Combine(Application.StartupPath, "Reports"), rptReportFact.Id);

                        Hashtable parameterValues;

                        parameterValues = new Hashtable();
                        // The report is filtered by a single PARAM_ID parameter holding this row's
                        // id as text.
                        parameterValues.Add("PARAM_ID", _id.ToString());

                        // using disposes the loaded ReportDocument after each export, so report
                        // resources are released per row rather than at the end of the batch.
                        using (CrystalDecisions.CrystalReports.Engine.ReportDocument _cryRptDoc = CLS_Report.LoadRPT(RptFilePath, parameterValues))
                        {
                            _cryRptDoc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, PDF_SavePath);
                        }

                        qrCodeBAL.DeleteQRCode(99, _id);
                        page++;
                    }

                    // Completion is signalled as in DownloadXML: StopForm, then ResultFORM with
                    // true, then the selection is cleared.
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ResultFORM", BoolValue = true });
                    TempGridCheckMark.ClearSelection();
                }
            }
            catch (Exception)
            {
                this.StopByError();
            }
            finally
            {
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
            }
        }

        /// <summary>
        /// Agrega una Relación de Pagos al Comprobante Actual
        /// </summary>
        public virtual void LoadPaymentArticulo(DataTable dt, string UUID)
        {
            try
            {
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "PROCESO", MssgDet = "LoadPayment_1_LN", MssgGral = "VisualizarPDF_1_LN" });

                DataTable _dt = new DataTable();
                // Quotes in the UUID are doubled because Select reads a single-quoted literal:
                // UUID AB'C gives the filter UUID = 'AB''C'. A null UUID becomes an empty string
                // and matches only rows whose UUID is empty.
                DataRow[] dr = dt.Select(string.Format("UUID = '{0}'", (UUID ?? string.Empty).Replace("'", "''")));
                // Clone copies the columns but no rows, and ImportRow copies each match into the
                // new table, so the source table is left unchanged.
                _dt = dt.Clone();
                for (int i = 0; i < dr.Length; i++)
                {
                    DataRow row = dr[i];
                    _dt.ImportRow(row);
                }
                // The filtered table goes out in a LoadGrid event. An invoice with no matching
                // rows still sends an empty table with the full schema.
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "LoadGrid", TableValue = _dt });
                this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "StopForm" });
            }
            catch (Exception)
            {
                this.StopByError();
            }
        }
        #endregion
        #region Background

        /// <summary>
        /// Evento Principal
        /// </summary>
        /// <param name="sender">Proceso que dispara el evento</param>
        /// <param name="e">Argumentos.</param>
        private void Background_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            string StepCustom = e.Response.StepCustom;

            // Events with the return-function step stop here. Every other step reaches OnCallback,
            // but only while FORM is set, so runs outside form mode raise nothing outward.
            if (StepCustom != GLOBALS.BACKGROUND_POS_RETURNFUNC)
            {
                if (LorvavexProcess != null && LorvavexProcess.FORM)
                {
                    OnCallback.Invoke((object)this, e.Response);
                }
            }
        }
        #endregion

        #region Subsets
        /// <summary>
        /// Obtiene la Configuración del Subset
        /// </summary>
        public CLS_SubsetInfo GetCreateSubsetFacturasByPagos(CLS_Enums_Info.InvoicesModule Module)
        {
            // All codes start empty, so a module other than Guardata or AuditaNET looks up a
            // subset with an empty code and report names.
            string strReport = string.Empty, strSubSetFact = string.Empty, codeSBS = string.Empty;
            string desSubSet = string.Empty;

            // Guardata and AuditaNET differ only in report name, detail source and subset code;
            // both share the same title.
            if (Module == CLS_Enums_Info.InvoicesModule.Guardata)
            {
                strReport = "RPT_FACTPAGOS_LN";
                strSubSetFact = "FACTPAGOSXML";
                codeSBS = ComprobantesBAL.m_DefaultSubsetCodeFactByPagGuardata;
                desSubSet = "CFDs_Relacionados_LN";
            }

            if (Module == CLS_Enums_Info.InvoicesModule.AuditaNET)
            {
                strReport = "RPT_AUDASIENTOSCTAPAGOAUDITANET_LN";
                strSubSetFact = "AUDASIENTOSCTAPAGOAUDITANET";
                codeSBS = ComprobantesBAL.m_DefaultSubsetCodeFactByPagAuditaNET;
                desSubSet = "CFDs_Relacionados_LN";
            }

            List<CLS_SubsetProcessInfo> entityRelationShipProcessInfoCollection;

            CLS_SubSet clsSubSet = new CLS_SubSet();
            // An existing configuration is reused and only completed; a new one is built only when
            // the lookup returns null.
            CLS_SubsetInfo _configSubsetInfo = clsSubSet.GetSubSetConfiguration(codeSBS);

            if (_configSubsetInfo != null)
            {
                // A write happens only when the stored configuration lacks processes or the header
                // relationship field. A complete one is returned unchanged without saving.
                if (_configSubsetInfo.Processes.Count == 0 || string.IsNullOrEmpty(_configSubsetInfo.RelationShipFieldEnc))
                {
                    CLS_ReportBAL objAccessCrystalReport = new CLS_ReportBAL();
                    // The detail source id is looked up by name here, but it is used only when the
                    // relationship field turns out to be missing.
                    int SourceDetailId = objAccessCrystalReport.GetId(strSubSetFact);
                    entityRelationShipProcessInfoCollection = new List<CLS_SubsetProcessInfo>();
                    entityRelationShipProcessInfoCollection = this.GetDefaultProcesses(Module);

                    // Defaults are added only to an empty process list, so processes already
                    // stored are never duplicated or replaced.
                    if (_configSubsetInfo.Processes.Count == 0)
                    {
                        foreach (CLS_SubsetProcessInfo entityReportProcess in entityRelationShipProcessInfoCollection)
                        {
                            _configSubsetInfo.Processes.Add(entityReportProcess);
                        }
                    }

                    // A missing header relationship field turns on the detail source and links
                    // header column ID to detail column ID_CFDI_ENC.
                    if (string.IsNullOrEmpty(_configSubsetInfo.RelationShipFieldEnc))
                    {
                        _configSubsetInfo.SourceDetail = true;
                        _configSubsetInfo.SourceIdDetail = SourceDetailId;
                        _configSubsetInfo.SourceTypeDetail = (CLS_SubsetInfo.eSubSetSourceType.FomratoCrystalReports);
                        _configSubsetInfo.RelationShipFieldEnc = "ID";
                        _configSubsetInfo.RelationShipFieldDet = "ID_CFDI_ENC";
                    }

                    // Save returns the id, which is written back so the returned configuration
                    // carries the stored row's id.
                    _configSubsetInfo.Id = clsSubSet.Save(_configSubsetInfo);
                }

                return _configSubsetInfo;
            }
            else
            {
                CLS_ReportBAL objAccessCrysReport = new CLS_ReportBAL();

                int SourceId = objAccessCrysReport.GetId(strReport);
                int SourceDetailId = objAccessCrysReport.GetId(strSubSetFact);

                // Without a report id greater than zero no configuration is created and null is
                // returned, so callers must handle a null result.
                if (SourceId > 0)
                {
                    // New configurations allow no editing or new rows, while multi-select, the
                    // Excel and preview buttons are on and the email button is off.
                    _configSubsetInfo = new CLS_SubsetInfo();
                    _configSubsetInfo.Processes = new List<CLS_SubsetProcessInfo>();
                    _configSubsetInfo.AllowEdit = false;
                    _configSubsetInfo.AllowNew = false;
                    _configSubsetInfo.Code = codeSBS;
                    _configSubsetInfo.DisplayEmailButton = false;
                    _configSubsetInfo.DisplayExcelButton = true;
                    _configSubsetInfo.DisplayPreviewButton = true;
                    _configSubsetInfo.MultiSelect = true;
                    _configSubsetInfo.SourceId = SourceId;
                    _configSubsetInfo.SourceType = (CLS_SubsetInfo.eSubSetSourceType.FomratoCrystalReports);
                    _configSubsetInfo.Title = desSubSet;
                    _configSubsetInfo.SourceDetail = true;
                    _configSubsetInfo.SourceIdDetail = SourceDetailId;
                    _configSubsetInfo.SourceTypeDetail = (CLS_SubsetInfo.eSubSetSourceType.FomratoCrystalReports);
                    _configSubsetInfo.RelationShipFieldEnc = "ID";
                    _configSubsetInfo.RelationShipFieldDet = "ID_CFDI_ENC";

                    foreach (CLS_SubsetProcessInfo entityReportProcess in this.GetDefaultProcesses(Module))
                    {
                        _configSubsetInfo.Processes.Add(entityReportProcess);
                    }
                    
                    // The id returned by Save is stored on the object before it is handed back.
                    _configSubsetInfo.Id = clsSubSet.Save(_configSubsetInfo);

                    return _configSubsetInfo;
                }
                else
                    return null;
            }
        }

        /// <summary>
        /// Builds four process entries in a fixed order: view XML, download XML, view PDF, download
        /// PDF. Each points at the same executable path, is hidden and does not refresh after
        /// running; only the Parameters text changes with the module.
        /// </summary>
        private List<CLS_SubsetProcessInfo> GetDefaultProcesses(CLS_Enums_Info.InvoicesModule _Module)
        {
            List<CLS_SubsetProcessInfo> entityProcessCollection = new List<CLS_SubsetProcessInfo>();

            try
            {
                CLS_SubsetProcessInfo entityProcess = new CLS_SubsetProcessInfo();

                entityProcess.ProcessName = Proc_VerXML;
                entityProcess.FullPath = GLOBALS.m_DefaultExeFilePath;
                // Parameters place the job code between BTN markers: for AuditaNET this gives
                // BTN(JOB)VERXMLAUDBTN(PID).
                entityProcess.Parameters = "BTN(JOB)" + (_Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamVerXml_Aud : ParamVerXml_Gda) + "BTN(PID)";
                entityProcess.UpdateAfterExecution = false;
                entityProcess.Visible = false;
                entityProcessCollection.Add(entityProcess);

                entityProcess = new CLS_SubsetProcessInfo();

                entityProcess.ProcessName = Proc_DescargarXML;
                entityProcess.FullPath = GLOBALS.m_DefaultExeFilePath;
                entityProcess.Parameters = "BTN(JOB)" + (_Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamDescXml_Aud : ParamDescXml_Gda) + "BTN(PID)";
                entityProcess.UpdateAfterExecution = false;
                entityProcess.Visible = false;
                entityProcessCollection.Add(entityProcess);

                entityProcess = new CLS_SubsetProcessInfo();

                entityProcess.ProcessName = Proc_VerPDF;
                entityProcess.FullPath = GLOBALS.m_DefaultExeFilePath;
                // PDF entries add an OPC segment: for Guardata the result is
                // BTN(JOB)VERPDFGDABTN(OPC)PAGOS_GDABTN(PID).
                entityProcess.Parameters = "BTN(JOB)" + (_Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamVerPDF_Aud : ParamVerPDF_Gda) + "BTN(OPC)" + ParamPagos_Gda + "BTN(PID)";
                entityProcess.UpdateAfterExecution = false;
                entityProcess.Visible = false;
                entityProcessCollection.Add(entityProcess);

                entityProcess = new CLS_SubsetProcessInfo();
                entityProcess.ProcessName = Proc_DescargarPDF;
                entityProcess.FullPath = GLOBALS.m_DefaultExeFilePath;
                entityProcess.Parameters = "BTN(JOB)" + (_Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamDescPDF_Aud : ParamDescPDF_Gda) + "BTN(OPC)" + ParamPagos_Gda + "BTN(PID)";
                entityProcess.UpdateAfterExecution = false;
                entityProcess.Visible = false;
                entityProcessCollection.Add(entityProcess);
            }
            catch (Exception ex)
            {
                // Any failure is rethrown with a fixed prefix placed directly before the original
                // message, with no separator.
                throw new Exception("ErrorObtenerProcesosXML_LN" + ex.Message);
            }

            return entityProcessCollection;
        }
        #endregion

        #region Functions
        /// <summary>
        /// Descarga masiva de XML´s
        /// </summary>
        /// <param name="IDs">IDs en el formato 1,2,3,4</param>
        /// <param name="Module">Integrador</param>
        /// <param name="savePath">Ruta de Guardado</param>
        public void DownloadXMLSubSet(string IDs, CLS_Enums_Info.InvoicesModule Module, string savePath)
        {
            string[] Ids;
            try
            {
                // Splitting on commas turns 3,7,12 into three entries, and input without a comma
                // becomes one entry as given. The copy loop produces an array equal to the split
                // result.
                if (IDs.Contains(","))
                {
                    string[] arrID = IDs.Split(',');
                    Ids = new string[arrID.Length];

                    for (int i = 0; i < arrID.Length; i++)
                    {
                        Ids[i] = arrID[i];
                    }
                }
                else
                {
                    Ids = new string[1];
                    Ids[0] = IDs;
                }

                // ShowForm is given a new Form instance. ShowWaitForm is then called only if the
                // wait form is not visible yet, and a description is set on it.
                SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("ProcesandoPorFavorEspere_LN");
                }

                bool allSuccess = true;
                for (int i = 0; i < Ids.Length; i++)
                {
                    // Each piece goes through Convert.ToInt32. An empty piece, such as the one a
                    // trailing comma in 3,7, leaves, throws FormatException, which ends the loop
                    // and lands in the outer catch.
                    int ID = Convert.ToInt32(Ids[i]);
                    SplashScreenManager.Default.SetWaitFormCaption("Procesando_LN");
                    // The counter shown is zero-based, so the first of three records reads
                    // Registro0de3_LN.
                    SplashScreenManager.Default.SetWaitFormDescription(string.Format("Registro{0}de{1}_LN", i, Ids.Length));

                    // DownloadXML only ever sets the flag to false, so one failure keeps it false.
                    this.DownloadXML(ID, Module, savePath, ref allSuccess);
                }

                if (SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.CloseWaitForm();
                }
                // A clean run shows a success box. Otherwise every queued message is shown, one
                // per line, and the list is cleared so it is not repeated.
                if (allSuccess)
                {
                    MessageBox.Show("ArchivosDescargadosCorrectamente_LN", "TituloPorFavorEsperé_LN", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    MessageBox.Show(string.Join(Environment.NewLine, this.ErrorList), "TituloPorFavorEsperé_LN", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.ErrorList.Clear();
                }
            }
            catch (Exception ex)
            {
                // Unexpected failures close the wait form first so it is not left open, then show
                // the message; nothing is rethrown.
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.CloseWaitForm();
                }
                MessageBox.Show(ex.Message, "TituloPorFavorEsperé_LN", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Visualiza el PDF de los comprobantes
        /// </summary>
        /// <param name="IDs">IDs en el formato 1,2,3,4</param>
        /// <param name="Module">Integrador</param>
        /// <param name="Direction">Dirección del comprobante</param>
        public void VisualizarPDFSubSet(string IDs, CLS_Enums_Info.InvoicesModule Module, CLS_Enums_Info.eCFDDirection Direction)
        {
            string[] Ids;
            try
            {
                // Same comma splitting as DownloadXMLSubSet: 4,8 gives two entries.
                if (IDs.Contains(","))
                {
                    string[] arrID = IDs.Split(',');
                    Ids = new string[arrID.Length];

                    for (int i = 0; i < arrID.Length; i++)
                    {
                        Ids[i] = arrID[i];
                    }
                }
                else
                {
                    Ids = new string[1];
                    Ids[0] = IDs;
                }

                string txt;
                CLS_ReportInfo reportFact = null;

                int IdComprobante = 0;
                CLS_ReportBAL objAccessCrystalReport = new CLS_ReportBAL();
                ArrayList parameterArrayList = new ArrayList();
                txt = string.Empty;

                // AuditaNET picks its own report and other modules the payments report. A missing
                // definition stops the run before any QR work.
                if (Module == CLS_Enums_Info.InvoicesModule.AuditaNET)
                {
                    reportFact = objAccessCrystalReport.GetReport("RPT_AUDASIENTOSCTAPAGOAUDITANET_LN");
                }
                else
                {
                    reportFact = objAccessCrystalReport.GetReport("RPT_FACTPAGOS_LN");
                }
                if (reportFact == null)
                {
                    throw new Exception("NoSeEncontróReporte_LN");
                }

                // Ids pass through an int conversion before being joined with pipes, so input 4, 8
                // with a space still gives 4|8 as the single report parameter.
                for (int i = 0; i < Ids.Length; i++)
                {
                    IdComprobante = Convert.ToInt32(Ids[i]);

                    if (string.IsNullOrEmpty(txt))
                    {
                        txt = IdComprobante.ToString();
                    }
                    else
                    {
                        txt = string.Format("{0}|{1}", txt, IdComprobante.ToString());
                    }
                }

                parameterArrayList.Add(txt);

                CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();
                CLS_ResultInfo _comprobante = new CLS_ResultInfo();
                // QR codes are created for every id that resolves to a result before the report
                // runs.
                foreach (string _qrId in Ids)
                {
                    IdComprobante = Convert.ToInt32(_qrId);
                    _comprobante = this.GetResult(IdComprobante, Module);
                    string SelloSAT = this.GetSelloSAT(IdComprobante, Module);

                    if (_comprobante != null)
                    {
                        qrCodeBAL.BuildAndInsertQRCode(99, _comprobante.Id, _comprobante.Total, _comprobante.TipoDeCambio, _comprobante.VersionCFDI, SelloSAT, _comprobante.RFCEmisor, _comprobante.RFCReceptor, _comprobante.UUID, 2, Direction);
                    }
                }
                CLS_Report report = new CLS_Report();
                try
                {
                    // PerformReport receives the report id, the one-entry parameter list and 0.
                    report.PerformReport(reportFact.Id, parameterArrayList, 0);
                }
                finally
                {
                    // The finally block removes the QR rows for every input id even when the
                    // report throws, so a failed preview does not leave them behind.
                    foreach (string _qrId in Ids)
                    {
                        qrCodeBAL.DeleteQRCode(99, Convert.ToInt32(_qrId));
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including a bad id or a missing report, ends in an error box
                // instead of propagating; this method shows no wait form.
                MessageBox.Show(ex.Message, "TituloPorFavorEsperé_LN", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Descarga masiva de PDF´s
        /// </summary>
        /// <param name="IDs">IDs en el formato 1,2,3,4</param>
        /// <param name="Module">Integrador</param>
        /// <param name="Direction">Dirección del comprobante</param>
        /// <param name="savePath">Ruta de Guardado</param>
        public void DownloadPDFSubSet(string IDs, CLS_Enums_Info.InvoicesModule Module, string savePath, CLS_Enums_Info.eCFDDirection Direction)
        {
            string[] Ids;
            try
            {
                if (IDs.Contains(","))
                {
                    string[] arrID = IDs.Split(',');
                    Ids = new string[arrID.Length];

                    for (int i = 0; i < arrID.Length; i++)
                    {
                        Ids[i] = arrID[i];
                    }
                }
                else
                {
                    Ids = new string[1];
                    Ids[0] = IDs;
                }

                // The wait form is set up as in DownloadXMLSubSet, with its own description.
                SplashScreenManager.ShowForm(new Form(), typeof(WaitForm1), true, true, false);
                if (SplashScreenManager.Default != null)
                {
                    if (!SplashScreenManager.Default.IsSplashFormVisible)
                    {
                        SplashScreenManager.Default.ShowWaitForm();
                    }
                    SplashScreenManager.Default.SetWaitFormDescription("DescargandoPDFs_LN");
                }

                // The variable is declared outside the loop, but each pass loads and disposes its
                // own document.
                ReportDocument cryRptDoc = null;

                for (int i = 0; i < Ids.Length; i++)
                {
                    int _id = Convert.ToInt32(Ids[i]);

                    // The report definition is fetched for each id, as in DownloadPDF, so a
                    // missing report stops the batch at its first id.
                    CLS_ReportBAL objAccessCrystalReport = new CLS_ReportBAL();
                    CLS_ReportInfo reportFact;
                    if (Module == CLS_Enums_Info.InvoicesModule.AuditaNET)
                    {
                        reportFact = objAccessCrystalReport.GetReport("RPT_AUDASIENTOSCTAPAGOAUDITANET_LN");
                    }
                    else
                    {
                        reportFact = objAccessCrystalReport.GetReport("RPT_FACTPAGOS_LN");
                    }

                    if (reportFact == null)
                    {
                        throw new Exception("NoSeEncontróReporte_LN");
                    }

                    CLS_ResultInfo _comprobante = new CLS_ResultInfo();
                    CLS_QRCodeBAL qrCodeBAL = new CLS_QRCodeBAL();

                    _comprobante = this.GetResult(_id, Module);
                    string SelloSAT = this.GetSelloSAT(_id, Module);

                    // The QR row exists only between this insert and the delete after the export.
                    if (_comprobante != null)
                    {
                        qrCodeBAL.BuildAndInsertQRCode(99, _comprobante.Id, _comprobante.Total, _comprobante.TipoDeCambio, _comprobante.VersionCFDI, SelloSAT, _comprobante.RFCEmisor, _comprobante.RFCReceptor, _comprobante.UUID, 2, Direction);
                    }

                    // Files are named RFC_UUID.pdf inside savePath, the same pattern as the XML
                    // export.
                    string nameFile = string.Format("{0}_{1}.pdf", _comprobante.RFC, _comprobante.UUID);
                    string PDF_SavePath = Path.Combine(savePath, nameFile);
                    string RptFilePath = objAccessCrystalReport.GetRPTFilePath(Path.Combine(Application.StartupPath, "Reports"), reportFact.Id);

                    Hashtable parameterValues;

                    parameterValues = new Hashtable();
                    parameterValues.Add("PARAM_ID", _id.ToString());

                    // Progress shows a zero-based position, so the last of five ids reads
                    // Registro4de5_LN.
                    SplashScreenManager.Default.SetWaitFormCaption("Procesando_LN");
                    SplashScreenManager.Default.SetWaitFormDescription(string.Format("Registro{0}de{1}_LN", i, Ids.Length));

                    cryRptDoc = CLS_Report.LoadRPT(RptFilePath, parameterValues);
                    // using disposes the document loaded just above once its PDF is written.
                    using (cryRptDoc)
                    {
                        cryRptDoc.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, PDF_SavePath);
                    }

                    qrCodeBAL.DeleteQRCode(99, _id);
                }

                if (SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.CloseWaitForm();
                }

                // The success box appears only when every id was exported. Any exception skips it
                // and shows the error instead, and PDFs already written stay on disk.
                MessageBox.Show("ArchivosDescargadosCorrectamente_LN", "TituloPorFavorEsperé_LN", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (Exception ex)
            {
                if (SplashScreenManager.Default != null && SplashScreenManager.Default.IsSplashFormVisible)
                {
                    SplashScreenManager.Default.CloseWaitForm();
                }
                MessageBox.Show(ex.Message, "TituloPorFavorEsperé_LN", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Agrega botones a la configuración del Subset
        /// </summary>
        /// <returns>True</returns>
        public bool AddBotonesVisualesToSubsetFacturas(int IntegradorId, CLS_Enums_Info.InvoicesModule Module)
        {
            CLS_ButtonInfo buttonInfo = new CLS_ButtonInfo();
            CLS_ButtonInfo.eProgramName programName = CLS_ButtonInfo.eProgramName.RelacionB;
            CLS_ButtonInfo.eSectionProgramName sectionProgramName = CLS_ButtonInfo.eSectionProgramName.Pagos;
            string IconPath = string.Empty;

            // A non-positive integrator id creates nothing and returns false. A positive id
            // returns true after all four buttons are checked.
            if (IntegradorId > 0)
            {
                Funciones.Funciones funciones = new Funciones.Funciones();

                CLS_Button clsButton = new CLS_Button();
                buttonInfo = new CLS_ButtonInfo();
                List<CLS_ButtonInfo> ButtonCollection = clsButton.FindBy(buttonInfo);
                int IdSaveButton = 0;

                buttonInfo = new CLS_ButtonInfo();
                buttonInfo.IdConfiguracion = IntegradorId;

                buttonInfo.ProgramName = programName.ToString();
                buttonInfo.ProgramSectionName = sectionProgramName.ToString();
                // Buttons are matched by configuration, program, section and prompt. A button is
                // saved only when that search finds nothing, so calling this again creates no
                // duplicates.
                buttonInfo.Prompt = Proc_VerXML;

                ButtonCollection = clsButton.FindBy(buttonInfo);

                if (ButtonCollection == null || ButtonCollection.Count <= 0)
                {
                    buttonInfo.IdConfiguracion = IntegradorId;

                    buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                    buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                    buttonInfo.Prompt = Proc_VerXML;
                    buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.MenuOption;
                    buttonInfo.Description = "VisualizadorDeCFD/CFDIS";
                    buttonInfo.ExeFullPath = GLOBALS.m_DefaultExeFilePath;
                    // Exe parameters use the same BTN markers as GetDefaultProcesses, for example
                    // BTN(JOB)VERXMLGDABTN(PID) for Guardata.
                    buttonInfo.ExeParameters = "BTN(JOB)" + (Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamVerXml_Aud : ParamVerXml_Gda) + "BTN(PID)";
                    buttonInfo.OptionTypeId = "LOBTX";
                    // Order values run from 1 to 4 across the four buttons, in the same sequence
                    // as the process list.
                    buttonInfo.Order = (short)1;
                    buttonInfo.ProcessType = CLS_ButtonInfo.eType.ExternalProgramExe;
                    buttonInfo.Enabled = true;

                    IconPath = funciones.GetResourceIcon_Path("KEYBOARD.ico");
                    // The icon path is set only when the icon resolves to an existing file;
                    // otherwise the button is saved without one.
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        buttonInfo.IconPath = IconPath;
                    }
                    // Save returns the new button id, which the icon upload needs, so the upload
                    // has to follow the save.
                    IdSaveButton = clsButton.Save(buttonInfo);
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        clsButton.UploadIconImageFile(IdSaveButton, IconPath, GLOBAL.gUsuario.Iniciales);
                    }
                }

                // A fresh object is used for each search, so fields set for the previous button do
                // not leak into the next query.
                buttonInfo = new CLS_ButtonInfo();
                buttonInfo.IdConfiguracion = IntegradorId;

                buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                buttonInfo.Prompt = Proc_DescargarXML;

                ButtonCollection = clsButton.FindBy(buttonInfo);

                if (ButtonCollection == null || ButtonCollection.Count <= 0)
                {
                    buttonInfo.IdConfiguracion = IntegradorId;

                    buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                    buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                    buttonInfo.Prompt = Proc_DescargarXML;

                    buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.MenuOption;
                    buttonInfo.Description = "DescargaDeCFD/CFDIS";
                    buttonInfo.ExeFullPath = GLOBALS.m_DefaultExeFilePath;
                    buttonInfo.ExeParameters = "BTN(JOB)" + (Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamDescXml_Aud : ParamDescXml_Gda) + "BTN(PID)";
                    buttonInfo.OptionTypeId = "LOBTX";
                    buttonInfo.Order = (short)2;
                    buttonInfo.ProcessType = CLS_ButtonInfo.eType.ExternalProgramExe;
                    buttonInfo.Enabled = true;

                    // Each button gets its own icon resource name, and the existence check is
                    // repeated for each one.
                    IconPath = funciones.GetResourceIcon_Path("STORAGE.ico");
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        buttonInfo.IconPath = IconPath;
                    }

                    IdSaveButton = clsButton.Save(buttonInfo);
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        clsButton.UploadIconImageFile(IdSaveButton, IconPath, GLOBAL.gUsuario.Iniciales);
                    }
                }

                buttonInfo = new CLS_ButtonInfo();
                buttonInfo.IdConfiguracion = IntegradorId;

                buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                buttonInfo.Prompt = Proc_VerPDF;

                ButtonCollection = clsButton.FindBy(buttonInfo);

                if (ButtonCollection == null || ButtonCollection.Count <= 0)
                {
                    buttonInfo.IdConfiguracion = IntegradorId;

                    buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                    buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                    buttonInfo.Prompt = Proc_VerPDF;

                    buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.MenuOption;
                    buttonInfo.Description = "VisualizadorDe_PDF_de_CFDIS";
                    buttonInfo.ExeFullPath = GLOBALS.m_DefaultExeFilePath;
                    buttonInfo.ExeParameters = "BTN(JOB)" + (Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamVerPDF_Aud : ParamVerPDF_Gda) + "BTN(OPC)" + ParamPagos_Gda + "BTN(PID)";
                    buttonInfo.OptionTypeId = "LOBTX";
                    buttonInfo.Order = (short)3;
                    buttonInfo.ProcessType = CLS_ButtonInfo.eType.ExternalProgramExe;
                    buttonInfo.Enabled = true;

                    IconPath = funciones.GetResourceIcon_Path("SHARP.ico");
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        buttonInfo.IconPath = IconPath;
                    }

                    IdSaveButton = clsButton.Save(buttonInfo);
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        clsButton.UploadIconImageFile(IdSaveButton, IconPath, GLOBAL.gUsuario.Iniciales);
                    }
                }

                buttonInfo = new CLS_ButtonInfo();
                buttonInfo.IdConfiguracion = IntegradorId;

                buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                buttonInfo.Prompt = Proc_DescargarPDF;

                ButtonCollection = clsButton.FindBy(buttonInfo);

                // Same find-then-create step for the download PDF button, which gets order 4.
                if (ButtonCollection == null || ButtonCollection.Count <= 0)
                {
                    buttonInfo.IdConfiguracion = IntegradorId;

                    buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.RelacionB.ToString();
                    buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.Pagos.ToString();
                    buttonInfo.Prompt = Proc_DescargarPDF;

                    buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.MenuOption;
                    buttonInfo.Description = "Desargador_PDF_de_CFDIS";
                    buttonInfo.ExeFullPath = GLOBALS.m_DefaultExeFilePath;
                    buttonInfo.ExeParameters = "BTN(JOB)" + (Module == CLS_Enums_Info.InvoicesModule.AuditaNET ? ParamDescPDF_Aud : ParamDescPDF_Gda) + "BTN(OPC)" + ParamPagos_Gda + "BTN(PID)";
                    buttonInfo.OptionTypeId = "LOBTX";
                    buttonInfo.Order = (short)4;
                    buttonInfo.ProcessType = CLS_ButtonInfo.eType.ExternalProgramExe;
                    buttonInfo.Enabled = true;

                    IconPath = funciones.GetResourceIcon_Path("HARMONY.ico");
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        buttonInfo.IconPath = IconPath;
                    }

                    IdSaveButton = clsButton.Save(buttonInfo);
                    if (!string.IsNullOrEmpty(IconPath) && File.Exists(IconPath))
                    {
                        clsButton.UploadIconImageFile(IdSaveButton, IconPath, GLOBAL.gUsuario.Iniciales);
                    }
                }

                // true means the four checks ran, not that any button was created.
                return true;
            }
            else
                return false;
        }
        #endregion
        #endregion
    }
}
