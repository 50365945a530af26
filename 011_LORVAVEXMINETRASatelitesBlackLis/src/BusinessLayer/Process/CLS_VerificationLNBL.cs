/*
 * Runs verifications against the Articulo69 and Articulo69B lists, builds per-division
 * concentrated reports and log histories, and emails Excel results, reporting progress as
 * CLS_BackgroundResponseInfo events through callback. Entry points test LorvavexProcess.FORM: in
 * form mode they start the work method on a thread via callback.RunMethod, and
 * Callback_GralCallback relays events to OnCallback; otherwise most do nothing, and the few that
 * run inline write an ErrorList summary to strResult. Work helpers catch their own exceptions, add
 * to ErrorList and clear a ref bool, which the caller turns into a throw that ends in StopByError.
 * Constructors must set the process, then the callback, then connect.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Business.Process;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Verification;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Comprobantes;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.DataLayer.Verification;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.ValidateRFCNASA;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.GeneralConfig;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using System.Data.Common;
using System.IO;
using ClosedXML.Excel;
using System.Reflection;
using System.Data.OleDb;
using System.Diagnostics;

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process
{
    /// <summary>
    /// One instance holds a whole run's state. ErrorList, BitacoraId, the result tables and the
    /// report DataSets persist between calls, and nothing in the class clears ErrorList,
    /// DsConcentrado, DsFacturas or DT_Result_Concentrado. A reused instance therefore reports
    /// earlier errors again and keeps adding to earlier report tables, so a fresh instance per run
    /// gives independent results.
    /// </summary>
    public class CLS_VerificationLNBL
    {
        /// <summary>
        /// Signature of OnCallback. The sender is this instance and the payload is the
        /// CLS_BackgroundResponseInfo taken from the CLS_BackgroundResponse that the callback
        /// raised.
        /// </summary>
        public delegate void Callback(object sender, CLS_BackgroundResponseInfo e);
        /// <summary>
        /// Raised only from Callback_GralCallback and only while LorvavexProcess.FORM is true. It
        /// is invoked without a null check, so an owner running in form mode must subscribe before
        /// starting any work that fires events.
        /// </summary>
        public event Callback OnCallback;

        /// <summary>
        /// Nested enum with Art69 = 0 and Art69B = 1. The validation flows pass
        /// CLS_DownloadBL.ListType, a different type, to DownloadLayout, so values of this enum are
        /// not interchangeable with that one.
        /// </summary>
        public enum ListType : int
        {
            Art69 = 0,
            Art69B = 1,
        }

        /// <summary>
        /// Created by SetThread. Every progress, result and finish event goes through its
        /// FireEvent, and RunMethod starts the background threads, so any method that fires events
        /// needs SetThread to have run first.
        /// </summary>
        protected CLS_BackgroundCallBack callback;
        /// <summary>
        /// NumeroPaso and DescripcionPaso track the current step of a validation flow.
        /// S0Client_OnResquest reports them for an ESTATUS request, for example "3 : Comprobar
        /// timbres y folios" while the records are being checked; other flows leave whatever the
        /// last run set.
        /// </summary>
        public string NumeroPaso = string.Empty;
        public string DescripcionPaso = string.Empty;
        public string ProcessName = string.Empty;
        public CLS_ConfiguracionLNInfo ConfigLNInfo;
        public CLS_ConfiguracionLNBAL ConfigLN = new CLS_ConfiguracionLNBAL();

        /// <summary>
        /// Settings that steer the whole class: FORM picks threaded form mode over inline console
        /// mode, SERVER0 decides whether ConnectToServer0 connects and whether Finish and
        /// StopByError disconnect, and SERVER0IP and SERVER0PORT give the endpoint used by Connect.
        /// </summary>
        public virtual CLS_LorvavexProcess_Info LorvavexProcess { get; set;    }
        public virtual CLS_ServerZeroClient S0Client { get; set; }
        /// <summary>
        /// Created lazily by AddError and StopByError. Messages are later joined with string.Concat
        /// and no separator, so errors "A" and "B" are reported as "AB".
        /// </summary>
        public List<string> ErrorList { get; set; }
        /// <summary>
        /// Backed by VerificationDAL, which its field initializer creates before any constructor
        /// body runs. The validation flows and LoadDefaultValuesA69 open their SqlConnection with
        /// this string, and the division report and log history check the coordinator company
        /// through it.
        /// </summary>
        public string ConnectionString
        {
            get { return this.VerificationDAL.ConnectionString; }
            set { this.VerificationDAL.ConnectionString = value; }
        }
        public CLS_VerificationDAL VerificationDAL = new CLS_VerificationDAL();
        public CLS_Enums_Info.VerificationType VerifyType { get; set; }
        public CLS_Enums_Info.ArticleType ArtType { get; set; }
        public CLS_Enums_Info.OriginType OriginType { get; set; }
        public CLS_Enums_Info.GeneralOrIndividual StyleType { get; set; }
        /// <summary>
        /// RFC list read by the Individual branches of Verify and by the history queries; it is
        /// handed on to the business layer as given, without parsing here.
        /// </summary>
        public string RFCs { get; set; }
        /// <summary>
        /// When true, Verify emails the verification result right after the check, and
        /// SendMailArticle69 ends with the plain Finish step instead of Finish("EndTaskByEventW").
        /// </summary>
        public bool AutoSend { get; set; }

        /// <summary>
        /// Filled by ReporteConcentradoLN2 with one table per division, each named after the
        /// company RFC. It travels to the listener in the Return event and is the concentrado
        /// source when the concentrated mail is sent.
        /// </summary>
        public DataSet DsConcentrado = new DataSet();
        /// <summary>
        /// Receives each division's related-invoice table when the report is ConDetalles, under the
        /// same name as that division's table in DsConcentrado.
        /// </summary>
        public DataSet DsFacturas = new DataSet();
        /// <summary>
        /// Union of all division results. Its schema is cloned from the first result table, later
        /// divisions are merged in, and placeholder rows from AddErrorConcentFactXDiv are added
        /// here for divisions that returned nothing.
        /// </summary>
        public DataTable DT_Result_Concentrado = new DataTable();
        public DataTable dtResultGeneral { get; set; }
        public DataTable dtResultIndividual { get; set; }
        /// <summary>
        /// Id of the verification log entry created at the start of each validation flow. Start's
        /// summary and the Return_IdBitacora event report it, and SendResult uses it to build the
        /// mail body.
        /// </summary>
        public int BitacoraId { get; set; }
        /// <summary>
        /// Console-mode summary written after Start, ReporteConcentradoXDivision or
        /// BitacoraConcentrdoXDivisiones run inline. With BitacoraId 42 and no errors it reads
        /// "BitacoraId : 42", "Resultado : Si" and "Detalles : Verificación Exitosa" on three
        /// lines.
        /// </summary>
        public string strResult { get; set; }
        /// <summary>
        /// Passed to VerificationDAL.GetProyectCorp by GetEmpresas to read the division
        /// configuration.
        /// </summary>
        public string PathLORVAVEX { get; set; }

        public CLS_Enums_Info.InvoicesModule InvoiceMod { get; set; }
        public CLS_Enums_Info.SaveInvoiceTotals SaveInvoice { get; set; }
        /// <summary>
        /// Holds the current division's concentrado while ReporteConcentradoLN2 loops. It is
        /// reassigned for each division, so after the loop it holds only the last one; the merged
        /// view is DT_Result_Concentrado.
        /// </summary>
        public DataTable DT_Result = new DataTable();
        /// <summary>
        /// Division list built by ReporteConcentradoLN2 or BitacoraConcentradoLN2 when the caller
        /// passes no table. FindDivisiones appends to it recursively, so it must already exist with
        /// its five string columns before that call.
        /// </summary>
        public DataTable dtConcentrado;
        /// <summary>
        /// Process id handed to each CLS_DownloadBL that the validation flows create; empty when
        /// the parameterless constructor was used.
        /// </summary>
        public string IDProcess_SZ;
        /// <summary>
        /// Union of the per-division log histories, built like DT_Result_Concentrado: the first
        /// history table fixes the schema, later ones are merged in, and AddTableBitacora adds
        /// zeroed placeholder rows.
        /// </summary>
        public DataTable DT_Result_ConcentradoBitacora = new DataTable();
        public DataTable DT_Result_Bitacora = new DataTable();
        /// <summary>
        /// Set when a division report or log history run fails, or when errors were recorded in
        /// console mode. Nothing in the class resets it, so after one failure
        /// ReporteConcentradoXDivisionLN skips its mail and the console summaries report No for the
        /// rest of this instance's life.
        /// </summary>
        bool HasErrorConcentFactXDiv;
        /// <summary>
        /// Order matters. GetProcess fills LorvavexProcess, which ConnectToServer0 reads. SetThread
        /// creates the callback that StopByError uses if connecting fails.
        /// </summary>
        public CLS_VerificationLNBL()
        {
            ////Obtenemos la configuración para los procesos de LORVAVEX
            GetProcess(String.Empty);
            ////Configuramos el thread
            SetThread();
            ////Nos conectamos al ServerZero
            ConnectToServer0();
            // An empty IDProcess_SZ reaches every CLS_DownloadBL this instance creates. With the
            // empty id GetProcess also left SERVER0 false, so ConnectToServer0 made no connection.
            IDProcess_SZ = String.Empty;
        }

        /// <summary>
        /// With a non-empty id the default settings from GetProcess have SERVER0 true, so
        /// construction tries to reach the default endpoint; a failure there is recorded in
        /// ErrorList and raised through StopByError before this constructor returns.
        /// </summary>
        public CLS_VerificationLNBL(string IDProcess)
        {
            ////Obtenemos la configuración para los procesos de LORVAVEX
            GetProcess(IDProcess);

            ////Configuramos el thread
            SetThread();

            ////Nos conectamos al ServerZero
            ConnectToServer0();
            // IDProcess_SZ is only read when CLS_DownloadBL instances are created, so setting it
            // after connecting does not affect the connection.
            IDProcess_SZ = IDProcess;
        }

        /// <summary>
        /// Constructor taking ready settings. SetProcess copies them, and a non-empty IDProcess
        /// replaces PROCESSID and forces SERVER0 on before ConnectToServer0 reads them;
        /// IDProcess_SZ is set before the thread setup here, which changes nothing else.
        /// </summary>
        public CLS_VerificationLNBL(LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            ////Seteamos la configuración del proceso
            SetProcess(_LorvavexProcess, IDProcess);
            IDProcess_SZ = IDProcess;

            ////Configuramos el thread
            SetThread();

            ////Nos conectamos al ServerZero
            ConnectToServer0();
        }

        /// <summary>
        /// Obtiene la conexión del cliente
        /// </summary>
        public virtual void ConnectToServer0()
        {
            try
            {
                // n stays at its default unless SERVER0 is set; when it is, the client is
                // identified to the server by PROCESSID, MODULE, NAME and DESCRIPTION.
                CLS_ServerZeroClient.Client_Info n = default(CLS_ServerZeroClient.Client_Info);
                if (this.LorvavexProcess != null)
                {
                    if (this.LorvavexProcess.SERVER0)
                    {
                        n = new CLS_ServerZeroClient.Client_Info
                        {
                            Id = this.LorvavexProcess.PROCESSID,
                            Module = this.LorvavexProcess.MODULE,
                            Name = this.LorvavexProcess.NAME,
                            Description = this.LorvavexProcess.DESCRIPTION
                        };
                        // Handlers are attached before Connect, so a status raised during Connect
                        // already reaches S0Client_OnServerZeroConnection, which turns a
                        // disconnected status into an ErrorList entry and StopByError.
                        this.S0Client = new CLS_ServerZeroClient(n);
                        this.S0Client.OnResquest += S0Client_OnResquest;
                        this.S0Client.OnServerZeroConnection += S0Client_OnServerZeroConnection;
                        this.S0Client.Connect(LorvavexProcess.SERVER0IP, LorvavexProcess.SERVER0PORT, 1000);
                    }
                }
            }
            catch (Exception Ex)
            {
                // The catch covers building the client info, creating the client and Connect. The
                // message is logged and StopByError then fires the Finish and ErrorByCall steps.
                AddError("No se pudo obtener la informacion del cliente, revisar la tabla LORVAVEX_PROCESS el registro con en ID = 1: " + Ex.Message);
                StopByError();
            }
        }

        /// <summary>
        /// Obtenemos la configuración de los procesos
        /// </summary>
        /// <param name="IDProcess">GUID de proceso</param>
        public virtual void GetProcess(string IDProcess)
        {
            try
            {
                // Defaults are filled only when nothing is set yet, so settings from a subclass or
                // an earlier SetProcess survive. They have FORM false, which is console mode, and
                // SERVER0 true only with an id: GetProcess("abc") gives PROCESSID "abc" and
                // SERVER0 true, while GetProcess("") gives PROCESSID "DEFAULT_PROCESS_ID" and
                // SERVER0 false.
                if (this.LorvavexProcess == null)
                {
                    CLS_LorvavexProcess_BAL _BAL = new CLS_LorvavexProcess_BAL();

                    this.LorvavexProcess = new CLS_LorvavexProcess_Info()
                    {
                        Id = 1,
                        PROCESSID = string.IsNullOrEmpty(IDProcess) ? "DEFAULT_PROCESS_ID" : IDProcess,
                        MODULE = "DEFAULT_MODULE",
                        NAME = "DEFAULT_NAME",
                        DESCRIPTION = "DEFAULT_DESCRIPTION",
                        ISAUTO = true,
                        SERVER0 = string.IsNullOrEmpty(IDProcess) ? false : true,
                        FORM = false,
                        SERVER0IP = "127.0.0.1",
                        SERVER0PORT = 3578
                    };
                }
            }
            catch (Exception Ex)
            {
                AddError("No se pudo obtener la informacion del cliente, revisar la tabla LORVAVEX_PROCESS el registro con en ID = 1: " + Ex.Message);
                StopByError();
            }
        }


        /// <summary>
        /// Seteamos la configuración de proceso: Caso CONSOLA
        /// </summary>
        /// <param name="_LorvavexProcess">Objeto de cofiguración del proceso</param>
        public virtual void SetProcess(LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            if (this.LorvavexProcess == null)
            {
                this.LorvavexProcess = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info();
            }
            // Fields are copied, so later changes to the passed object do not reach this instance.
            // A null argument leaves LorvavexProcess as it was, or blank if it was null.
            if (_LorvavexProcess != null)
            {

                this.LorvavexProcess.Id = _LorvavexProcess.Id;
                // A non-empty IDProcess overrides the copied PROCESSID and forces SERVER0 on two
                // lines below; with an empty id both values come from the argument.
                this.LorvavexProcess.PROCESSID = string.IsNullOrEmpty(IDProcess) ? _LorvavexProcess.PROCESSID : IDProcess;
                this.LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                this.LorvavexProcess.NAME = _LorvavexProcess.NAME;
                this.LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                this.LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                this.LorvavexProcess.SERVER0 = string.IsNullOrEmpty(IDProcess) ? _LorvavexProcess.SERVER0 : true;
                this.LorvavexProcess.FORM = _LorvavexProcess.FORM;
                this.LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                this.LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }

        /// <summary>
        /// Seteamos la configuración de proceso: Caso Formulario
        /// </summary>
        /// <param name="_LorvavexProcess">Objeto de cofiguración del proceso</param>
        public virtual void SetProcess(LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            if (this.LorvavexProcess == null)
            {
                this.LorvavexProcess = new LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info();
            }
            // This overload copies every field exactly as given, with no id override, so SERVER0
            // and PROCESSID are whatever the argument holds.
            if (_LorvavexProcess != null)
            {
                this.LorvavexProcess.Id = _LorvavexProcess.Id;
                this.LorvavexProcess.PROCESSID = _LorvavexProcess.PROCESSID;
                this.LorvavexProcess.MODULE = _LorvavexProcess.MODULE;
                this.LorvavexProcess.NAME = _LorvavexProcess.NAME;
                this.LorvavexProcess.DESCRIPTION = _LorvavexProcess.DESCRIPTION;
                this.LorvavexProcess.ISAUTO = _LorvavexProcess.ISAUTO;
                this.LorvavexProcess.SERVER0 = _LorvavexProcess.SERVER0;
                this.LorvavexProcess.FORM = _LorvavexProcess.FORM;
                this.LorvavexProcess.SERVER0IP = _LorvavexProcess.SERVER0IP;
                this.LorvavexProcess.SERVER0PORT = _LorvavexProcess.SERVER0PORT;
            }
        }

        /// <summary>
        /// Configuración del thread
        /// </summary>
        public virtual void SetThread()
        {
            // Each call creates a fresh callback and subscribes Callback_GralCallback to it;
            // events fired on a previous callback object no longer go through this instance's
            // field.
            this.callback = new CLS_BackgroundCallBack();
            this.callback.GralCallBack += this.Callback_GralCallback;
        }

        /// <summary>
        /// Seteamos el parametro IsAuto de los procesos
        /// </summary>
        /// <param name="_IsAuto">Valor para el parametro IsAuto</param>
        public virtual void SetIsAuto(bool _IsAuto)
        {
            if (this.LorvavexProcess != null)
            {
                this.LorvavexProcess.ISAUTO = _IsAuto;
            }
        }

        /// <summary>
        /// Seteamos el parametro With ServerZero de los procesos
        /// </summary>
        /// <param name="_Withserver0">Valor para el parametro With ServerZero</param>
        public virtual void SetWithServer0(bool _Withserver0)
        {
            // Changing SERVER0 after construction neither connects nor disconnects by itself.
            // ConnectToServer0 already ran in the constructor, and the flag is read again only
            // when Finish or StopByError decide whether to call Disconnect.
            if (this.LorvavexProcess != null)
            {
                this.LorvavexProcess.SERVER0 = _Withserver0;
            }
        }

        /// <summary>
        /// Seteamos el parametro With Form de los procesos
        /// </summary>
        /// <param name="_WithForm">Valor para el parametro With Form</param>
        public virtual void SetWithForm(bool _WithForm)
        {
            // FORM is read at each entry point, so switching it changes whether later calls start
            // threads or run inline, and whether Callback_GralCallback relays events to
            // OnCallback.
            if (this.LorvavexProcess != null)
            {
                this.LorvavexProcess.FORM = _WithForm;
            }
        }

        /// <summary>
        /// Agrega un error a la lista de errores
        /// </summary>
        /// <param name="_error">Mensaje de error</param>
        public virtual void AddError(string _error)
        {
            // ErrorList stays null until the first error; Start and the console summaries treat
            // null the same as an empty list.
            if (this.ErrorList == null)
                this.ErrorList = new List<string>();

            this.ErrorList.Add(_error);
        }

        /// <summary>
        /// Finaliza el proceso por error
        /// </summary>
        public virtual void StopByError()
        {
            // Guarantees string.Concat below has a list to join; with no recorded errors the
            // ErrorByCall message is an empty string.
            if (this.ErrorList == null)
                this.ErrorList = new List<string>();

            if (this.S0Client != null)
            {
                // LorvavexProcess is read without a null check. S0Client is only created by
                // ConnectToServer0 when LorvavexProcess was set.
                if (this.LorvavexProcess.SERVER0)
                {
                    this.S0Client.Disconnect();
                }
            }

            // Finish is fired before ErrorByCall, so a listener sees the end of work first and the
            // joined error text second. ErrorList is not cleared, so each later StopByError
            // repeats every earlier message.
            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "Finish"
            });

            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "ErrorByCall",
                MssgGral = string.Concat(this.ErrorList)
            });
        }

        /// <summary>
        /// Finaliza el proceso por algun mensaje especial
        /// </summary>
        /// <param name="_mssg">Mensaje a mostrar por finalizar el proceso</param>
        public virtual void Finish(string _mssg)
        {
            // The message travels as MssgGral on an EndTask step that follows the Finish step.
            // Callers in this class pass "EndTaskByEventW" as the message text.
            if (this.S0Client != null && this.LorvavexProcess.SERVER0)
            {
                this.S0Client.Disconnect();
            }

            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "Finish",
            });
            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "EndTask",
                MssgGral = _mssg,
            });
        }

        /// <summary>
        /// Finaliza el proceso
        /// </summary>
        public virtual void Finish()
        {
            // Fires only the Finish step, with no EndTask step; SendMailArticle69 takes this form
            // when AutoSend is on.
            if (this.S0Client != null && this.LorvavexProcess.SERVER0)
            {
                this.S0Client.Disconnect();
            }

            this.callback.FireEvent(new CLS_BackgroundResponseInfo()
            {
                StepCustom = "Finish"
            });
        }

        



        #region "Métodos comunes de procesos"

        /// <summary>
        /// Inicialización de proceso relacionado a Estuder
        /// </summary>
        public virtual void Start()
        {
            // A null LorvavexProcess makes Start do nothing, not even setting strResult.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    // In form mode Verify runs on a thread started by callback.RunMethod and Start
                    // returns at once, so strResult is left as it was and results arrive through
                    // OnCallback.
                    callback.RunMethod(new System.Threading.Thread(() => Verify()));
                }
                else
                {
                    // In console mode Verify runs on this thread and its events go nowhere,
                    // because Callback_GralCallback relays only in form mode; the outcome is read
                    // from ErrorList instead.
                    Verify();
                    bool has_error = false;
                    if (ErrorList != null)
                    {
                        if (ErrorList.Count > 0)
                            has_error = true;
                    }

                    // ErrorList also holds errors added before Start, such as a failed server
                    // connection in the constructor, and those make Resultado No. Example:
                    // BitacoraId 7 with errors "X" and "Y" gives Resultado No and Detalles XY.
                    strResult = string.Format("BitacoraId : {0} \r\nResultado : {1}\r\nDetalles : {2}", BitacoraId, (has_error ? "No" : "Si"), (has_error ? string.Concat(ErrorList) : "Verificación Exitosa"));
                }
            }
        }

        /// <summary>
        /// Inicializa la consulta del historial
        /// </summary>
        public virtual void StartConsultation()
        {
            // Form mode only; in console mode neither history query runs and no event is fired.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                    this.callback.RunMethod(new System.Threading.Thread(VerifyConsultation));
            }
        }

        /// <summary>
        /// Inicializa la consulta del historial de ambos artículos
        /// </summary>
        public virtual void StartConsultationAll()
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                    this.callback.RunMethod(new System.Threading.Thread(VerifyConsultationAll));
            }
        }

        /// <summary>
        /// Realiza la verificación dependiendo en el Articulo
        /// </summary>
        public virtual void Verify()
        {
            switch (this.VerifyType)
            {
                case CLS_Enums_Info.VerificationType.Local:
                    switch (this.ArtType)
                    {
                        case CLS_Enums_Info.ArticleType.Articulo69:
                            switch (this.StyleType)
                            {
                                case CLS_Enums_Info.GeneralOrIndividual.General:
                                    switch (this.OriginType)
                                    {
                                        case CLS_Enums_Info.OriginType.Clientes:
                                            ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType.Clientes, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Proveedores:
                                            ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType.Proveedores, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Todos:
                                            ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType.Todos, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                    }
                                    break;
                                case CLS_Enums_Info.GeneralOrIndividual.Individual:
                                    //Pide RFC
                                    ValidateIndividualArticulo69(CLS_Enums_Info.OriginType.Todos, this.RFCs, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                    break;
                            }
                            break;
                        case CLS_Enums_Info.ArticleType.Articulo69B:
                            switch (this.StyleType)
                            {
                                case CLS_Enums_Info.GeneralOrIndividual.General:
                                    switch (this.OriginType)
                                    {
                                        case CLS_Enums_Info.OriginType.Clientes:
                                            ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType.Clientes, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Proveedores:
                                            ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType.Proveedores, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Todos:
                                            ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType.Todos, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                    }
                                    break;
                                case CLS_Enums_Info.GeneralOrIndividual.Individual:
                                    //Pide RFC
                                    ValidateIndividualArticulo69B(CLS_Enums_Info.OriginType.Todos, this.RFCs, CLS_Enums_Info.VerificationType.Local, this.SaveInvoice, this.InvoiceMod);
                                    break;
                            }
                            break;
                    }
                    break;
                // The WebService tree mirrors the Local one; only the VerificationType argument
                // passed on differs.
                case CLS_Enums_Info.VerificationType.WebService:
                    switch (this.ArtType)
                    {
                        case CLS_Enums_Info.ArticleType.Articulo69:
                            switch (this.StyleType)
                            {
                                case CLS_Enums_Info.GeneralOrIndividual.General:
                                    switch (this.OriginType)
                                    {
                                        case CLS_Enums_Info.OriginType.Clientes:
                                            ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType.Clientes, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Proveedores:
                                            ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType.Proveedores, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Todos:
                                            ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType.Todos, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                    }
                                    break;
                                case CLS_Enums_Info.GeneralOrIndividual.Individual:
                                    //Pide RFC
                                    ValidateIndividualArticulo69(CLS_Enums_Info.OriginType.Todos, this.RFCs, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                    break;
                            }
                            break;
                        case CLS_Enums_Info.ArticleType.Articulo69B:
                            switch (this.StyleType)
                            {
                                case CLS_Enums_Info.GeneralOrIndividual.General:
                                    switch (this.OriginType)
                                    {
                                        case CLS_Enums_Info.OriginType.Clientes:
                                            ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType.Clientes, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Proveedores:
                                            ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType.Proveedores, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                        case CLS_Enums_Info.OriginType.Todos:
                                            ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType.Todos, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                            break;
                                    }
                                    break;
                                case CLS_Enums_Info.GeneralOrIndividual.Individual:
                                    //Pide RFC
                                    ValidateIndividualArticulo69B(CLS_Enums_Info.OriginType.Todos, this.RFCs, CLS_Enums_Info.VerificationType.WebService, this.SaveInvoice, this.InvoiceMod);
                                    break;
                            }
                            break;
                    }
                    break;
            }

            // Sending happens after the chosen validation method has already fired its Finish
            // events and Return_IdBitacora, and it runs whether or not that verification
            // succeeded. SendResult then emails the table that matches StyleType, using the
            // BitacoraId that flow set.
            if (this.AutoSend)
            {
                NumeroPaso = "$";
                DescripcionPaso = "Envio de resultado";
                SendResult();
            }

        }

        /// <summary>
        /// Envia el resultado de la verificación
        /// </summary>
        public virtual void SendResult()
        {
            // Calls SendMailArticle69 directly on the current thread whatever FORM is. The empty
            // strings make SendMailArticle fall back to the configured administrator addresses or
            // the SMTP login as recipients.
            SendMailArticle69(this.BitacoraId, this.ArtType, (this.StyleType == CLS_Enums_Info.GeneralOrIndividual.General) ? this.dtResultGeneral : this.dtResultIndividual, string.Empty, string.Empty);
        }

        /// <summary>
        /// Enviar resultados de verificación
        /// </summary>
        /// <param name="_IdBitacora">Id de bitacora</param>
        /// <param name="_ArtType">Artículo actual</param>
        /// <param name="_dt">Tabla con resultados de verificación</param>
        /// <param name="EmailTo">Correo de destino</param>
        /// <param name="EmailCC">Correo de destino copia</param>
        public virtual void SendResult(int _IdBitacora, CLS_Enums_Info.ArticleType _ArtType, DataTable _dt, string EmailTo, string EmailCC)
        {
            // Form mode only: the mail runs on a callback thread. In console mode this overload
            // does nothing, unlike the parameterless one.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => SendMailArticle69(_IdBitacora, _ArtType, _dt, EmailTo, EmailCC)));
                }
            }
        }

        /// <summary>
        /// Revisa la lista de artículos 69, Individual
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="RFCs">RFCs a buscar.</param>
        /// <param name="TipoVerificacion">Tipo de Verificación [Local | WebService]</param>
        public virtual void VerifyA69Individual(CLS_Enums_Info.OriginType Origen, string RFCs, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Same thread wrapper as the other entry points. The lambda captures the arguments, so
            // the work uses the values passed here rather than the properties Verify reads.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => ValidateIndividualArticulo69(Origen, RFCs, TipoVerificacion, SaveInvoiceV, InvoiceModule)));
                }
            }
        }

        /// <summary>
        /// Revisa la lista de artículos 69, General
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="TipoVerificacion">Tipo de Verificación [Local | WebService]</param>
        public virtual void VerifyA69General(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => ValidateGeneralArticulo69ByList(Origen, TipoVerificacion, SaveInvoiceV, InvoiceModule)));
                }
            }
        }

        /// <summary>
        /// Revisa la lista de artículos 69B, General
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="TipoVerificacion">Tipo de Verificación [Local | WebService]</param>
        public virtual void VerifyA69BGeneral(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => ValidateGeneralArticulo69B_ByList(Origen, TipoVerificacion, SaveInvoiceV, InvoiceModule)));
                }
            }
        }

        /// <summary>
        /// Revisa la lista de artículos 69B, Individual
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="RFCs">RFCs a buscar.</param>
        /// <param name="TipoVerificacion">Tipo de Verificación [Local | WebService]</param>
        public virtual void VerifyA69BIndividual(CLS_Enums_Info.OriginType Origen, string RFCs, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => ValidateIndividualArticulo69B(Origen, RFCs, TipoVerificacion, SaveInvoiceV, InvoiceModule)));
                }
            }
        }

        /// <summary>
        /// Envia correos de bitacora
        /// </summary>
        /// <param name="IdBitacora">Id de bitacora</param>
        /// <param name="CurrentArticle">Artículo actual</param>
        /// <param name="dt">Tabla con resultados de verificación</param>
        /// <param name="EmailTo">Correo de destino</param>
        /// <param name="EmailCC">Correo de destino copia</param>
        public virtual void SendMailArticle(int IdBitacora, CLS_Enums_Info.ArticleType CurrentArticle, DataTable dt, string EmailTo, string EmailCC)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => SendMailArticle69(IdBitacora, CurrentArticle, dt, EmailTo, EmailCC)));
                }
            }
        }

        /// <summary>
        /// Acuse de verificación.
        /// </summary>
        public virtual void AcuseVerificacion(DataTable dt, CLS_Enums_Info.ArticleType CurrentArticle, GridCheckBoxRowSelector TempGridCheckMark, string FechaVerificacion)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => AcuseVerificacionArticulo(dt, CurrentArticle, TempGridCheckMark, FechaVerificacion)));
                }
            }
        }

        /// <summary>
        /// Enviar resúmenes de verificacíon.
        /// </summary>
        public virtual void SendMailConcentrado(CLS_Enums_Info.ArticleType Article,
                                         CLS_Enums_Info.ConcentratedReport Detalles,
                                         CLS_Enums_Info.InvoicesModule Modulo,
                                         DataSet DSFact,
                                         DataSet DsConRFC,
                                         CLS_Enums_Info.SendMail SendMail,
                                         CLS_Enums_Info.DeleteFile DeleteFile,
                                         string EmailTo,
                                         string EmailCC,
                                         CLS_Enums_Info.SendForm SendForm,
                                         CLS_Enums_Info.TotalInvoices TotalFacturas
                                         )
        {
            // Forwards to the SendForm overload of SendMailConcentradoLN, which picks ConDetalles
            // or SinDetalles handling and decides whether a Finish follows.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => SendMailConcentradoLN(Article, Detalles, Modulo, DSFact, DsConRFC, SendMail, DeleteFile, EmailTo, EmailCC, SendForm)));
                }
            }
        }

        /// <summary>
        /// Generar el reporte concentrado por divisiones
        /// </summary>
        /// <param name="Article">Articulo actual</param>
        /// <param name="Detalles">Reporte concentrado con o sin detalles</param>
        /// <param name="Modulo">Modulos de facturas a consultar</param>
        public virtual void ReporteConcentradoXDivision(CLS_Enums_Info.ArticleType Article, CLS_Enums_Info.ConcentratedReport Detalles, CLS_Enums_Info.InvoicesModule Modulo, DataTable DT, CLS_Enums_Info.SendMail SendMail, CLS_Enums_Info.DeleteFile DeleteFile, CLS_Enums_Info.OriginType OriginType, CLS_Enums_Info.TotalInvoices Totalfacturas)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    this.callback.RunMethod(new System.Threading.Thread(() => ReporteConcentradoXDivisionLN(Article, Detalles, Modulo, DT, SendMail, DeleteFile, OriginType, Totalfacturas)));
                }
                else
                {
                    // Console path: ReporteConcentradoXDivisionLN runs inline, including its
                    // optional mail and Finish, and then the summary is written. The flag may
                    // already be true from the work method's catch; the ErrorList check also
                    // catches errors that did not throw there, such as a failed mail.
                    ReporteConcentradoXDivisionLN(Article, Detalles, Modulo, DT, SendMail, DeleteFile, OriginType, Totalfacturas);

                    if (ErrorList != null && ErrorList.Count > 0)
                        HasErrorConcentFactXDiv = true;

                    strResult = string.Format("BitacoraId : {0} \r\nResultado : {1}\r\nDetalles : {2}", BitacoraId, (HasErrorConcentFactXDiv ? "No" : "Si"), (HasErrorConcentFactXDiv ? string.Concat(ErrorList) : "Verificación Exitosa"));
                }
            }
        }

        /// <summary>
        /// Bitacora de los concentrados de las divisiones
        /// </summary>
        /// <param name="Article">Articulo actual</param>
        public virtual void BitacoraConcentrdoXDivisiones(CLS_Enums_Info.ArticleType Article, DataTable DT)
        {
            // Same shape as ReporteConcentradoXDivision, with BitacoraConcentradoXDivisionLN as
            // the work method and no mail step.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                    callback.RunMethod(new System.Threading.Thread(() => BitacoraConcentradoXDivisionLN(Article, DT)));
                else
                {
                    BitacoraConcentradoXDivisionLN(Article, DT);

                    if (ErrorList != null && ErrorList.Count > 0)
                        HasErrorConcentFactXDiv = true;

                    strResult = string.Format("BitacoraId : {0} \r\nResultado : {1}\r\nDetalles : {2}", BitacoraId, (HasErrorConcentFactXDiv ? "No" : "Si"), (HasErrorConcentFactXDiv ? string.Concat(ErrorList) : "Verificación Exitosa"));
                }
            }
        }

        /// <summary>
        /// Cargar las empresas y valores por defecto
        /// </summary>
        public virtual void LoadEmpresasByDivision()
        {
            // Form mode only; in console mode the division list is not loaded and nothing is
            // returned.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                    callback.RunMethod(new System.Threading.Thread(() => LoadEmpresasByDivisionLN()));
            }
        }
        #endregion



        #region "Métodos de procesos de Consultas"


        /// <summary>
        /// Thread bodies for StartConsultation and StartConsultationAll; they read RFCs and ArtType
        /// from the properties at the moment the thread runs, not when the thread was started.
        /// </summary>
        public virtual void VerifyConsultation()
        {
            GetHistorialArticulo(this.RFCs, this.ArtType);
        }

        public virtual void VerifyConsultationAll()
        {
            GetHistorialArticulo(this.RFCs);
        }
        /// <summary>
        /// Builds an empty table named DsResultsXDivision with IdConfig as int, Habilitado as bool
        /// and string columns Columna3 through Columna10; the inclusive bounds 3..10 give eight
        /// string columns, ten in all. Any failure returns null instead of throwing.
        /// </summary>
        private DataTable ResultsEF()
        {
            try
            {
                DataTable dt = new DataTable();
                dt.TableName = "DsResultsXDivision";
                dt.Columns.Add("IdConfig", typeof(int));
                dt.Columns.Add("Habilitado", typeof(bool));

                for (int r = 3; r <= 10; r++)
                {
                    dt.Columns.Add(string.Format("Columna{0}", r), typeof(string));
                }

                return dt;
            }
            catch 
            {
                return null;
            }
        }
        #endregion



        #region "Métodos privados de este BLL"

        /// <summary>
        /// Envía los resúmenes de verificación.
        /// </summary>
        /// <param name="Article">Defina si es Artículo 69 o 69B</param>
        /// <param name="Detalles">Defina si los reportes se envían solo con el Estatus o con todas las facturas.</param>
        /// <param name="Modulo">Defina si son Facturas emitidas, recibidas o ambas.</param>
        /// <param name="DSFact">Dataset de Facturas.</param>
        /// <param name="DsConRFC">Dataset de concentrador.</param>
        /// <param name="SendMail">Defina si se envían los correos.</param>
        /// <param name="DeleteFile">Defina si se borran los archivos locales después de enviados.</param>
        /// <param name="EmailTo">Correo de destino</param>
        /// <param name="EmailCC">Correo de destino copia.</param>
        /// <param name="SendForm">Define si se envía desde el formulario.</param>
        public virtual void SendMailConcentradoLN(CLS_Enums_Info.ArticleType Article,
                                    CLS_Enums_Info.ConcentratedReport Detalles,
                                    CLS_Enums_Info.InvoicesModule Modulo,
                                    DataSet DSFact,
                                    DataSet DsConRFC,
                                    CLS_Enums_Info.SendMail SendMail,
                                    CLS_Enums_Info.DeleteFile DeleteFile,
                                    string EmailTo,
                                    string EmailCC,
                                    CLS_Enums_Info.SendForm SendForm)
        {
            try
            {
                CLS_Articulo69BAL Art69BAL = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL Art69B_BAL = new CLS_Articulo69B_BAL();
                bool _result = true;

                // Progress event first, then the ref-bool overload does the work. Argument order
                // matters: this overload receives (DSFact, DsConRFC) but the worker takes (DSCon,
                // DSFact), so DsConRFC goes first, and SinDetalles passes null for the invoices.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Generar concentradores y generar reportes en formato de Excel",
                    MssgGral = "Realizando proceso"
                });

                // A Detalles value other than ConDetalles or SinDetalles calls neither branch,
                // leaves _result true and counts as success.
                if (Detalles == CLS_Enums_Info.ConcentratedReport.ConDetalles)
                    SendMailConcentradoLN(Article, Detalles, Modulo, DsConRFC, DSFact, SendMail, DeleteFile, EmailTo, EmailCC, ref _result);
                else if (Detalles == CLS_Enums_Info.ConcentratedReport.SinDetalles)
                    SendMailConcentradoLN(Article, Detalles, Modulo, DsConRFC, null, SendMail, DeleteFile, EmailTo, EmailCC, ref _result);

                // The empty exception only routes control to the catch; the reason is already in
                // ErrorList from the worker.
                if (!_result)
                    throw new Exception();

                // Only SinFormulario ends with Finish("EndTaskByEventW"); any other SendForm value
                // fires no finishing event on success.
                if (SendForm == CLS_Enums_Info.SendForm.SinFormulario)
                    Finish("EndTaskByEventW");
            }
            catch (Exception Ex)
            {
                // Also catches exceptions from the progress event itself; StopByError then reports
                // whatever ErrorList holds.
                StopByError();
            }
        }


        /// <summary>
        /// Envía los resúmenes de verificación.
        /// </summary>
        /// <param name="Article">Defina si es Artículo 69 o 69B</param>
        /// <param name="Detalles">Defina si los reportes se envían solo con el Estatus o con todas las facturas.</param>
        /// <param name="Modulo">Defina si son Facturas emitidas, recibidas o ambas.</param>
        /// <param name="DSCon">Dataset de concentrador.</param>
        /// <param name="DSFact">Dataset de Facturas.</param>
        /// <param name="SendMail">Defina si se envían los correos.</param>
        /// <param name="DeleteFile">Defina si se borran los archivos locales después de enviados.</param>
        /// <param name="EmailTo">Correo de destino</param>
        /// <param name="EmailCC">Correo de destino copia.</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        public virtual void SendMailConcentradoLN(CLS_Enums_Info.ArticleType Article,
                                                CLS_Enums_Info.ConcentratedReport Detalles,
                                                CLS_Enums_Info.InvoicesModule Modulo,
                                                DataSet DSCon,
                                                DataSet DSFact,
                                                CLS_Enums_Info.SendMail SendMail,
                                                CLS_Enums_Info.DeleteFile DeleteFile,
                                                string EmailTo,
                                                string EmailCC,
                                                ref bool _result)
        {
            try
            {
                string TemplateName = string.Empty;
                string _CurrentArticle = string.Empty;
                ////Validación de variables en blanco
                if (Article == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    _CurrentArticle = "Art69";
                }
                if (Article == CLS_Enums_Info.ArticleType.Articulo69B)
                {
                    _CurrentArticle = "Art69B";
                }

                Funciones.Funciones BllFunciones = new Funciones.Funciones();
                // The coordinator company lookup with its default connection gates the whole send;
                // a null result throws straight into the catch below, before any folder or file is
                // created.
                if (new CLS_CompaniaBAL().GetCompaniaInfo() == null)
                {
                    throw new Exception("No se puede conectar a la base de datos del Coordinador");
                }

                ////Lee la configuración del cliente
                CLS_EstuderConfigurationInfo conf = new CLS_ClientConfiguration().GetConfig();
                if (conf == null)
                {
                    throw new Exception("No existe configuración para el envío de correos.");
                }

                // The SMTP login serves as sender and as last-resort recipient, so it must be a
                // valid address before any file is written.
                if (string.IsNullOrWhiteSpace(conf.SmtpLogin) || !CLS_Email.IsValidEmailAddress(conf.SmtpLogin))
                {
                    throw new Exception("El email de configuración no es correcto.");
                }

                if (Article == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    TemplateName = "Concentrado69";
                }
                if (Article == CLS_Enums_Info.ArticleType.Articulo69B)
                {
                    TemplateName = "Concentrado69B";
                }
                CLS_EmailTemplateInfo Email = new CLS_EmailTemplate().GetEmailTemplate(TemplateName);

                if (Email == null)
                {
                    throw new Exception(string.Format("No existe {0}", TemplateName));
                }

                string BaseDir = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\", string.Empty), "Concentradores");
                if (!Directory.Exists(BaseDir))
                {
                    Directory.CreateDirectory(BaseDir);
                }

                string path = string.Empty; string fileName = string.Empty, fileNameAudita = string.Empty;
                // Files of one day share a folder named with today's date in dd-MM-yyyy form;
                // CreateDirectory on an existing folder succeeds, so repeated runs on the same day
                // reuse it.
                string folder = DateTime.Now.ToString("dd-MM-yyyy");

                // Names follow <article>_<module>_<folder>.xlsx for ConDetalles and
                // <article>_<folder>.xlsx otherwise. Ambos produces two names, one for each single
                // module.
                if (Detalles == CLS_Enums_Info.ConcentratedReport.ConDetalles)
                {
                    if (Modulo == CLS_Enums_Info.InvoicesModule.Ambos)
                    {
                        path = Path.Combine(BaseDir, folder);
                        Directory.CreateDirectory(path);
                        fileName = _CurrentArticle + "_" + CLS_Enums_Info.InvoicesModule.Guardata.ToString() + "_" + folder + ".xlsx";
                        Path.Combine(path, fileName);

                        fileNameAudita = _CurrentArticle + "_" + CLS_Enums_Info.InvoicesModule.AuditaNET.ToString() + "_" + folder + ".xlsx";
                        Path.Combine(path, fileNameAudita);

                    }
                    else if (Modulo == CLS_Enums_Info.InvoicesModule.Guardata)
                    {
                        path = Path.Combine(BaseDir, folder);
                        Directory.CreateDirectory(path);

                        fileName = _CurrentArticle + "_" + CLS_Enums_Info.InvoicesModule.Guardata.ToString() + "_" + folder + ".xlsx";
                        Path.Combine(path, fileName);
                    }
                    else
                    {
                        path = Path.Combine(BaseDir, folder);
                        Directory.CreateDirectory(path);

                        fileName = _CurrentArticle + "_" + CLS_Enums_Info.InvoicesModule.AuditaNET.ToString() + "_" + folder + ".xlsx";
                        Path.Combine(BaseDir, fileName);
                    }
                }
                else
                {
                    path = Path.Combine(BaseDir, folder);
                    Directory.CreateDirectory(path);

                    fileName = _CurrentArticle + "_" + folder + ".xlsx";
                    Path.Combine(path, fileName);
                }

                //zip
                try
                {
                    List<string> zip = new List<string>();

                    if (Detalles == CLS_Enums_Info.ConcentratedReport.ConDetalles)
                    {
                        if (Modulo == CLS_Enums_Info.InvoicesModule.Ambos)
                        {
                            // With Ambos each module's workbook is exported separately into the
                            // day folder, then one archive is made from a name in which either
                            // module name is replaced by the Ambos name, so
                            // Art69_<module>_<folder>.xlsx becomes Art69_Ambos_<folder>.xlsx.
                            // ComprimirXLSX receives that name and the folder, and what it returns
                            // is attached to the mail.
                            BllFunciones.ExportExcelDetails(DSCon, DSFact, path, Path.GetFileNameWithoutExtension(fileName), CLS_Enums_Info.InvoicesModule.Guardata.ToString());
                            BllFunciones.ExportExcelDetails(DSCon, DSFact, path, Path.GetFileNameWithoutExtension(fileNameAudita), CLS_Enums_Info.InvoicesModule.AuditaNET.ToString());

                            zip.Add(BllFunciones.ComprimirXLSX(fileNameAudita.Replace(CLS_Enums_Info.InvoicesModule.AuditaNET.ToString(), CLS_Enums_Info.InvoicesModule.Ambos.ToString()).Replace(CLS_Enums_Info.InvoicesModule.Guardata.ToString(), CLS_Enums_Info.InvoicesModule.Ambos.ToString()), path));
                        }
                        else if (Modulo == CLS_Enums_Info.InvoicesModule.Guardata)
                        {
                            BllFunciones.ExportExcelDetails(DSCon, DSFact, path, Path.GetFileNameWithoutExtension(fileName), CLS_Enums_Info.InvoicesModule.Guardata.ToString());
                            zip.Add(BllFunciones.ComprimirXLSX(fileName, path));
                        }
                        else
                        {
                            BllFunciones.ExportExcelDetails(DSCon, DSFact, path, Path.GetFileNameWithoutExtension(fileName), CLS_Enums_Info.InvoicesModule.AuditaNET.ToString());
                            zip.Add(BllFunciones.ComprimirXLSX(fileName, path));
                        }
                    }
                    else
                    {
                        // SinDetalles exports only the concentrado DataSet; the invoice DataSet
                        // plays no part on this path.
                        BllFunciones.ExportarExcel(DSCon, path, Path.GetFileNameWithoutExtension(fileName));
                        zip.Add(BllFunciones.ComprimirXLSX(fileName, path));
                    }

                    ////Envio de correos
                    string path_email = "Correos.txt";
                    // Correos.txt is a relative path, so it resolves against the process's current
                    // directory, not against BaseDir.
                    List<string> _EmailTo = new List<string>();
                    List<string> _EmailCC = new List<string>();

                    // Recipient precedence: explicit EmailTo, split on ';' with each entry
                    // validated and trimmed, and EmailCC read only in this case; otherwise the
                    // lines of a non-empty Correos.txt, falling back to SmtpLogin when none
                    // validates; otherwise the AdministratorEmail entries; otherwise SmtpLogin. An
                    // EmailTo of three entries, one blank and one failing validation, yields one
                    // To address.
                    if (!string.IsNullOrEmpty(EmailTo))
                    {
                        foreach (var mail in EmailTo.ToString().Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                        {
                            if (!string.IsNullOrWhiteSpace(mail) && CLS_Email.IsValidEmailAddress(mail))
                            {
                                _EmailTo.Add(mail.Trim());
                            }
                        }

                        if (!string.IsNullOrEmpty(EmailCC))
                        {
                            foreach (var mail in EmailCC.ToString().Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                            {
                                if (!string.IsNullOrWhiteSpace(mail) && CLS_Email.IsValidEmailAddress(mail))
                                {
                                    _EmailCC.Add(mail.Trim());
                                }
                            }
                        }

                    }
                    else
                    {
                        // The file must exist and be non-empty. Lines are split on
                        // Environment.NewLine, so a file whose line endings differ from the
                        // platform's comes through as one long entry that then fails validation.
                        if (File.Exists(path_email) && !string.IsNullOrEmpty(File.ReadAllText(path_email)))
                        {
                            foreach (var mail in File.ReadAllText(path_email).Split(new string[] { Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries))
                            {
                                if (!string.IsNullOrWhiteSpace(mail) && CLS_Email.IsValidEmailAddress(mail))
                                {
                                    _EmailTo.Add(mail.Trim());
                                }
                            }

                            if (_EmailTo.Count == 0)
                            {
                                _EmailTo.Add(conf.SmtpLogin.ToString());
                            }
                        }
                        else
                        {
                            // When AdministratorEmail is non-empty but none of its entries
                            // validates, _EmailTo stays empty; the SmtpLogin fallback applies only
                            // when the field itself is empty.
                            if (!string.IsNullOrEmpty(conf.AdministratorEmail.ToString()))
                            {
                                foreach (var mail in conf.AdministratorEmail.ToString().Split(new string[] { ";" }, StringSplitOptions.RemoveEmptyEntries))
                                {
                                    if (!string.IsNullOrWhiteSpace(mail) && CLS_Email.IsValidEmailAddress(mail))
                                    {
                                        _EmailTo.Add(mail.Trim());
                                    }
                                }
                            }
                            else
                            {
                                _EmailTo.Add(conf.SmtpLogin.ToString());
                            }
                        }
                    }

                    // With SendMail other than Enviar the workbooks are still generated and
                    // compressed; only the send is skipped. The CC overload is used only when at
                    // least one CC address passed validation.
                    if (SendMail == CLS_Enums_Info.SendMail.Enviar)
                    {
                        if (_EmailCC.Count == 0)
                        {
                            CLS_Email.SendEmailMessage(conf.SmtpServer, conf.SmtpPort, conf.SmtpLogin, conf.SmtpPass,
                               conf.SmtpLogin, Email.Subject, _EmailTo,
                               Email.Subject, Email.Body, false, true, zip, conf.SmtpSSL);
                        }
                        else
                        {
                            CLS_Email.SendEmailMessage(conf.SmtpServer, conf.SmtpPort, conf.SmtpLogin, conf.SmtpPass,
                               conf.SmtpLogin, Email.Subject, _EmailTo,
                               Email.Subject, Email.Body, false, true, zip, conf.SmtpSSL, _EmailCC);
                        }
                    }
                }
                finally
                {
                    // With Eliminar the finally deletes the whole day folder recursively,
                    // including files from earlier runs that day. Delete failures are swallowed,
                    // so an exception from the export or the send still propagates unchanged.
                    try
                    {
                        if (DeleteFile == CLS_Enums_Info.DeleteFile.Eliminar && Directory.Exists(path))
                            Directory.Delete(path, true);
                    }
                    catch (Exception)
                    {
                    }
                }
                // Reached only if generation and sending threw nothing. The catch below records
                // the message and sets _result false, which the SendForm overload turns into
                // StopByError.
                _result = true;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al enviar los concentrados por correo : {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Cargar las empresas y valores por defecto
        /// </summary>
        public virtual void LoadEmpresasByDivisionLN()
        {
            try
            {
                bool _dtb = true;

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Cargando las empresas...",
                    MssgGral = "Realizando proceso"
                });

                // GetEmpresas returns null with _dtb false on failure. On success the Return event
                // carries the division configuration table, and a Finish step is fired directly,
                // without the S0Client disconnect that Finish() would do.
                DataTable dtb = GetEmpresas(ref _dtb);

                if (!_dtb)
                    throw new Exception();

                ////Obtengo los valores default
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return",
                    TableValue = dtb
                });

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Finish"
                });

            }
            catch (Exception Ex)
            {
                StopByError();
            }
        }

        /// <summary>
        /// Generar el reporte concentrado por divisiones
        /// </summary>
        /// <param name="Article">Articulo actual</param>
        /// <param name="Detalles">Reporte concentrado con o sin detalles</param>
        /// <param name="Modulo">Modulos de facturas a consultar</param>
        public virtual void ReporteConcentradoXDivisionLN(CLS_Enums_Info.ArticleType Article, CLS_Enums_Info.ConcentratedReport Detalles, CLS_Enums_Info.InvoicesModule Modulo, DataTable DT, CLS_Enums_Info.SendMail SendMail, CLS_Enums_Info.DeleteFile DeleteFile, CLS_Enums_Info.OriginType OriginType, CLS_Enums_Info.TotalInvoices TotalFacturas)
        {
            try
            {
                bool _result = true;
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Realizando el concentrado de las divisiones",
                    MssgGral = "Realizando proceso"
                });

                // ReporteConcentradoLN2 fills DsConcentrado, DsFacturas and DT_Result_Concentrado
                // as side effects and returns the merged table.
                DataTable _DT = ReporteConcentradoLN2(Article, Detalles, Modulo, DT, OriginType, TotalFacturas, ref _result);

                if (!_result)
                    throw new Exception();

                // ObjList order is fixed: index 0 is DsConcentrado and index 1 is DsFacturas, so a
                // receiver must read them by position.
                List<object> objList = new List<object>();
                objList.Add(this.DsConcentrado);
                objList.Add(this.DsFacturas);

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return",
                    TableValue = _DT,
                    ObjList = objList
                });
            }
            catch (Exception Ex)
            {
                // The flag is set before StopByError so the finally block below skips the mail for
                // a failed report.
                this.HasErrorConcentFactXDiv = true;
                StopByError();
            }
            finally
            {
                // The finally runs on success and failure alike. On success with Enviar,
                // SendMailConcentradoLN gets DsFacturas as invoices and DsConcentrado as
                // concentrado, matching its (DSFact, DsConRFC) order, and with SinFormulario it
                // fires its own Finish("EndTaskByEventW"). Listeners then see the Finish and
                // EndTask pair twice, once from there and once below.
                if (SendMail == CLS_Enums_Info.SendMail.Enviar)
                {
                    if (this.HasErrorConcentFactXDiv == false)
                        SendMailConcentradoLN(Article, Detalles, Modulo, this.DsFacturas, this.DsConcentrado, SendMail, DeleteFile, string.Empty, string.Empty, CLS_Enums_Info.SendForm.SinFormulario);
                }
                Finish("EndTaskByEventW");
            }
        }

        /// <summary>
        /// Generar el reporte concentrado por divisiones
        /// </summary>
        /// <param name="Article">Articulo actual</param>
        /// <param name="Detalles">Reporte concentrado con o sin detalles</param>
        /// <param name="Modulo">Modulos de facturas a consultar</param>
        public virtual DataTable ReporteConcentradoLN2(CLS_Enums_Info.ArticleType Article, CLS_Enums_Info.ConcentratedReport Detalles, CLS_Enums_Info.InvoicesModule Modulo, DataTable DT, CLS_Enums_Info.OriginType OriginType, CLS_Enums_Info.TotalInvoices Totalfacturas, ref bool _result)
        {
            try
            {
                Funciones.Funciones Func = new Funciones.Funciones();
                CLS_Articulo69BAL Art69BLL = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL Art69BBLL = new CLS_Articulo69B_BAL();

                ////Primero validamos que el cliente este en modo de divisiones
                CLS_CompaniaInfo _CompaniaInfoPrincipal = new CLS_CompaniaBAL() { ConnectionString = this.ConnectionString }.GetCompaniaInfo();

                // The coordinator company is read with this instance's ConnectionString; a null
                // result aborts before any division is touched.
                if (_CompaniaInfoPrincipal == null)
                    throw new Exception("No se puede conectar a la base de datos del Coordinador");

                // Without a caller-supplied division table one is built: the row with Id 1 is the
                // root, whose FechaInicio and FechaFin both take its FechaDesde and whose IdConfig
                // takes its Movimiento, and FindDivisiones appends its descendants. With no Id 1
                // row, DT stays null, the loop is skipped, and DT_Result_Concentrado is returned
                // as it stands with _result true.
                string IdProyecto = string.Empty, Movimiento = string.Empty, FechaInicio_Divisiones = string.Empty, Configuracion = string.Empty, CUIP_Divisiones = string.Empty;
                ////Compara si existen divisiones
                if (DT == null)
                {
                    DataTable _dt11 = new DataTable();
                    bool _dt11_result = true;
                    _dt11 = GetEmpresas(ref _dt11_result);
                    if (!_dt11_result)
                        throw new Exception();

                    ////Encontramos la division y Concentramos. 
                    DataRow[] dr = _dt11.Select("Id = 1  ");

                    // Only the first matching row is used as the root; the filter "Id = 1"
                    // compares the Id column with the number 1.
                    if (dr.Length > 0)
                    {
                        IdProyecto = dr[0]["Id"].ToString();
                        Movimiento = dr[0]["Movimiento"].ToString();
                        FechaInicio_Divisiones = dr[0]["FechaDesde"].ToString();
                        Configuracion = dr[0]["Configuracion"].ToString();
                        CUIP_Divisiones = dr[0]["ConfigRFC"].ToString();

                        dtConcentrado = new DataTable();
                        dtConcentrado.Columns.Add("Division", typeof(string));
                        dtConcentrado.Columns.Add("IdConfig", typeof(string));
                        dtConcentrado.Columns.Add("FechaInicio", typeof(string));
                        dtConcentrado.Columns.Add("FechaFin", typeof(string));
                        dtConcentrado.Columns.Add("ConfigRFC", typeof(string));

                        DataRow NR = dtConcentrado.NewRow();
                        NR["Division"] = Configuracion;
                        NR["IdConfig"] = Movimiento;
                        NR["FechaInicio"] = FechaInicio_Divisiones;
                        NR["FechaFin"] = FechaInicio_Divisiones;
                        NR["ConfigRFC"] = CUIP_Divisiones;

                        dtConcentrado.Rows.Add(NR);

                        FindDivisiones(_dt11, FechaInicio_Divisiones, IdProyecto, FechaInicio_Divisiones);

                        DT = dtConcentrado;
                    }
                }
                // Each row is one division. IdConfig must parse as an int, because
                // NewConnectionString builds that division's connection from it; a non-numeric
                // value makes Convert.ToInt32 throw FormatException, which ends the whole report
                // in the catch.
                if (DT != null && DT.Rows.Count > 0)
                {
                    foreach (DataRow dr in DT.Rows)
                    {
                        string Configuracion_Cnn = string.Empty;
                        Configuracion_Cnn = Func.NewConnectionString(Convert.ToInt32(dr["IdConfig"].ToString()));
                        CLS_CompaniaInfo _CompaniaInfo = new CLS_CompaniaBAL() { ConnectionString = Configuracion_Cnn }.GetCompaniaInfo();

                        string temp_Nombre = string.Empty; string TableName = string.Empty;
                        // When the division's company cannot be read, the table is named ConfigRFC
                        // plus "_error" and the report name is "No existe compañía", so the
                        // division still appears in the output; ConfigRFC ABC123 gives table
                        // ABC123_error.
                        if (_CompaniaInfo != null)
                        {
                            temp_Nombre = _CompaniaInfo.RazonSocial;
                            TableName = _CompaniaInfo.Rfc;
                        }
                        else
                        {
                            TableName = dr["ConfigRFC"].ToString() + "_error";
                            temp_Nombre = "No existe compañía";
                        }

                        //Generamos el concentrado
                        if (Article == CLS_Enums_Info.ArticleType.Articulo69)
                        {
                            // The article picks the loader. Both receive the row's FechaInicio and
                            // FechaFin strings as they are, including the arrow-joined path that
                            // FindDivisiones writes into FechaFin.
                            DT_Result = Art69BLL.LoadConcentradoXDivisionA69(Totalfacturas, Modulo, OriginType, dr["FechaInicio"].ToString(), dr["FechaFin"].ToString(), temp_Nombre, Detalles, Configuracion_Cnn);
                        }
                        else
                        {
                            DT_Result = Art69BBLL.LoadConcentradoXDivisionA69B(Totalfacturas, Modulo, OriginType, dr["FechaInicio"].ToString(), dr["FechaFin"].ToString(), temp_Nombre, Detalles, Configuracion_Cnn);

                        }

                        ////Si es vacio se necesita rellenar la fecha
                        if (DT_Result == null)
                        {
                            // A null result is retried with OriginType.Ninguno against the global
                            // system connection instead of the division's connection. The lines
                            // after this use DT_Result without a null check, so a second null ends
                            // in the catch.
                            if (Article == CLS_Enums_Info.ArticleType.Articulo69)
                            {
                                DT_Result = Art69BLL.LoadConcentradoXDivisionA69(Totalfacturas, Modulo, CLS_Enums_Info.OriginType.Ninguno, dr["FechaInicio"].ToString(), dr["FechaFin"].ToString(), temp_Nombre, Detalles, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                            }
                            else
                            {
                                DT_Result = Art69BBLL.LoadConcentradoXDivisionA69B(Totalfacturas, Modulo, CLS_Enums_Info.OriginType.Ninguno, dr["FechaInicio"].ToString(), dr["FechaFin"].ToString(), temp_Nombre, Detalles, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                            }
                        }

                        //Generamos el reporte individual.
                        DT_Result.TableName = TableName;

                        // The first division's table fixes the merged schema; Clone copies columns
                        // and constraints but no rows.
                        if (DT_Result_Concentrado == null || DT_Result_Concentrado.Columns.Count == 0)
                            DT_Result_Concentrado = DT_Result.Clone();

                        // An empty division adds a placeholder row naming the company and dates
                        // before the merge, so the division is still listed in the concentrated
                        // view.
                        if (DT_Result == null || DT_Result.Rows.Count == 0)
                        {
                            AddErrorConcentFactXDiv(temp_Nombre, dr["FechaInicio"].ToString(), dr["FechaFin"].ToString());
                        }

                        // Table names within a DataSet must be unique, so two divisions resolving
                        // to the same RFC make Tables.Add throw DuplicateNameException and end the
                        // report in the catch.
                        DsConcentrado.Tables.Add(DT_Result);
                        // Merge appends the rows, matching on a primary key if the cloned schema
                        // defines one.
                        DT_Result_Concentrado.Merge(DT_Result);

                        if (Detalles == CLS_Enums_Info.ConcentratedReport.ConDetalles)
                        {
                            // Invoices come from the same division connection and are stored in
                            // DsFacturas under the division's table name.
                            DataTable dt = new ComprobantesDAL() { ConnectionString = Configuracion_Cnn }.GetRelatedInvoicesCallBack(Article, OriginType, Modulo, Configuracion_Cnn);
                            dt.TableName = TableName;
                            DsFacturas.Tables.Add(dt);
                        }
                    }
                }
                _result = true;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Error en la generación del concentrado por divisiones : {0}", Ex.Message));
            }

            // The merged table is returned on failure too, holding whatever divisions finished
            // before the exception; callers decide by _result, not by the return value.
            return DT_Result_Concentrado;
        }


        /// <summary>
        /// Obtiene el listado de las empresas
        /// </summary>
        /// <returns></returns>
        public virtual DataTable GetEmpresas(ref bool _result2)
        {
            DataTable _dt1 = new DataTable();
            DataTable _dt = new DataTable();
            DataTable _dt2 = new DataTable();
            try
            {
                // An empty configuration counts as failure: the throw below is caught here, so the
                // caller gets null, _result2 false and the message in ErrorList.
                DataTable _dt11 = VerificationDAL.GetProyectCorp(this.PathLORVAVEX);

                if (_dt11.Rows.Count == 0)
                    throw new Exception("No hay ninguna divisiona configurada en la aplicación de Estuder-Tracking");

                _result2 = true;

                return _dt11;
            }
            catch (Exception Ex)
            {
                _result2 = false;
                AddError("Error al obtener los proyectos : " + Ex.Message);

                return null;
            }
        }

        /// <summary>
        /// Depth-first walk that appends one dtConcentrado row per child of IdProyecto, a child
        /// being a row whose ProyectId equals the parent's Id, while Ruta accumulates the
        /// FechaDesde chain. With root A: leaf child B gives FechaInicio A, FechaFin A-&gt;B; child
        /// C with grandchild D gives C as FechaInicio C, FechaFin A-&gt;C, then D as FechaInicio C,
        /// FechaFin A-&gt;C-&gt;D.
        /// </summary>
        private void FindDivisiones(DataTable _dt11, string FechaIni, string IdProyecto, string Ruta)
        {
            int x = 0; DataRow[] dr11;
            string FechaInicio = string.Empty;
            try
            {
                // The id is concatenated unquoted into the filter expression, so it must be a
                // literal the ProyectId column can compare with.
                dr11 = _dt11.Select("ProyectId = " + IdProyecto + "  ");
                for (x = 0; x < dr11.Length; x++)
                {
                    var NewRow = dtConcentrado.NewRow();

                    ////Buscamos si tiene mas empresas relacionadas
                    DataRow[] _dr = _dt11.Select("ProyectId = " + dr11[x]["Id"].ToString() + "  ");
                    // A child with its own children starts its range at its own FechaDesde; a leaf
                    // inherits the start passed down from its parent.
                    if (_dr.Length != 0)
                        FechaInicio = dr11[x]["FechaDesde"].ToString();
                    else
                        FechaInicio = FechaIni;

                    NewRow["Division"] = dr11[x]["Configuracion"].ToString();
                    NewRow["IdConfig"] = dr11[x]["Movimiento"].ToString();
                    NewRow["FechaInicio"] = FechaInicio;
                    NewRow["FechaFin"] = Ruta + "->" + dr11[x]["FechaDesde"].ToString();
                    NewRow["ConfigRFC"] = dr11[x]["ConfigRFC"].ToString();

                    dtConcentrado.Rows.Add(NewRow);

                    // Recursion happens after the child's row is added, so each parent precedes
                    // its descendants, and the depth equals the length of the ProyectId chain.
                    if (_dr.Length != 0)
                    {
                        FindDivisiones(_dt11, FechaInicio, dr11[x]["Id"].ToString(), Ruta + "->" + FechaInicio);
                    }

                }
            }
            catch (Exception Ex)
            {
                // Rethrowing wraps only the message, so the caller's catch sees the original text
                // but not the original exception type or stack trace.
                throw new Exception(Ex.Message);
            }
        }

        /// <summary>
        /// Adds a placeholder row to DT_Result_Concentrado for a division with no results: the
        /// company name goes in IdConfig, the dates in FechaInicio and FechaFin, and several other
        /// columns addressed by position are set to empty strings. The schema must come from the
        /// loader's table, with at least nineteen columns and the named ones present, or the
        /// indexers throw.
        /// </summary>
        private void AddErrorConcentFactXDiv(string _EFName, string _FechaInicio, string _FechaFin)
        {
            DataRow _dr2 = DT_Result_Concentrado.NewRow();
            _dr2[7] = string.Empty;
            _dr2[6] = string.Empty;
            _dr2[15] = string.Empty;
            _dr2[4] = string.Empty;
            _dr2["IdConfig"] = _EFName;
            _dr2[18] = string.Empty;
            _dr2["Division"] = string.Empty;
            _dr2["FechaInicio"] = _FechaInicio;
            _dr2["FechaFin"] = _FechaFin;
            DT_Result_Concentrado.Rows.Add(_dr2);
        }

        /// <summary>
        /// Carga la bitacora del concentrador por divisiones
        /// </summary>
        /// <param name="Article">Articulo actual</param>
        public virtual void BitacoraConcentradoXDivisionLN(CLS_Enums_Info.ArticleType Article, DataTable DT)
        {
            try
            {
                bool _result = true;
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Realizando la consulta del historico",
                    MssgGral = "Realizando proceso"
                });

                // BitacoraConcentradoLN2 fills DT_Result_ConcentradoBitacora and returns it, along
                // with an ErrorList entry and _result false on failure.
                DataTable _DT = BitacoraConcentradoLN2(Article, DT, ref _result);

                if (!_result)
                    throw new Exception();

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return",
                    TableValue = _DT
                });
                // A return inside try still runs the finally, so Finish("EndTaskByEventW") follows
                // the Return event on success and follows StopByError's events on failure.
                return;
            }
            catch (Exception Ex)
            {
                this.HasErrorConcentFactXDiv = true; 
                StopByError();
            }
            finally
            {
                Finish("EndTaskByEventW");
            }
        }

        /// <summary>
        /// Carga la bitacora del concentrador por divisiones
        /// </summary>
        /// <param name="Article">Articulo actual</param>
        public virtual DataTable BitacoraConcentradoLN2(CLS_Enums_Info.ArticleType Article, DataTable DT, ref bool _result)
        {
            try
            {
                Funciones.Funciones Func = new Funciones.Funciones();
                CLS_HistorialVerificacionArticulo69BAL Art69BAL = new CLS_HistorialVerificacionArticulo69BAL();

                ////Primero validamos que el cliente este en modo de divisiones
                CLS_CompaniaInfo _CompaniaInfoPrincipal = new CLS_CompaniaBAL() { ConnectionString = this.ConnectionString }.GetCompaniaInfo();

                if (_CompaniaInfoPrincipal == null)
                    throw new Exception("No se puede conectar a la base de datos del Coordinador");

                // The division table is built exactly as in ReporteConcentradoLN2: the row with Id
                // 1 as root and FindDivisiones for the rest, skipped when the caller supplies DT.
                DataTable _dt11 = new DataTable();
                ////Compara si existen divisiones
                if (DT == null)
                {
                    bool _dt11_result = true;
                    _dt11 = GetEmpresas(ref _dt11_result);
                    if (!_dt11_result)
                        throw new Exception();

                    ////Encontramos la division y Concentramos. 
                    DataRow[] dr = _dt11.Select("Id = 1  ");

                    if (dr.Length > 0)
                    {
                        string IdProyecto = dr[0]["Id"].ToString();
                        string Movimiento = dr[0]["Movimiento"].ToString();
                        string FechaInicio_Divisiones = dr[0]["FechaDesde"].ToString();
                        string Configuracion = dr[0]["Configuracion"].ToString();
                        string CUIP_Divisiones = dr[0]["ConfigRFC"].ToString();

                        dtConcentrado = new DataTable();
                        dtConcentrado.Columns.Add("Division", typeof(string));
                        dtConcentrado.Columns.Add("IdConfig", typeof(string));
                        dtConcentrado.Columns.Add("FechaInicio", typeof(string));
                        dtConcentrado.Columns.Add("FechaFin", typeof(string));
                        dtConcentrado.Columns.Add("ConfigRFC", typeof(string));

                        DataRow NR = dtConcentrado.NewRow();
                        NR["Division"] = Configuracion;
                        NR["IdConfig"] = Movimiento;
                        NR["FechaInicio"] = FechaInicio_Divisiones;
                        NR["FechaFin"] = FechaInicio_Divisiones;
                        NR["ConfigRFC"] = CUIP_Divisiones;

                        dtConcentrado.Rows.Add(NR);
                        FindDivisiones(_dt11, FechaInicio_Divisiones, IdProyecto, FechaInicio_Divisiones);
                        DT = dtConcentrado;
                    }
                }

                if (DT != null && DT.Rows.Count > 0)
                {
                    foreach (DataRow dr in DT.Rows)
                    {
                        string Configuracion_Cnn = string.Empty;
                        Configuracion_Cnn = Func.NewConnectionString(Convert.ToInt32(dr["IdConfig"].ToString()));
                        CLS_CompaniaInfo _CompaniaInfo = new CLS_CompaniaBAL() { ConnectionString = Configuracion_Cnn }.GetCompaniaInfo();

                        string temp_Nombre = string.Empty;
                        // A missing company leaves the name empty here, whereas the report
                        // substitutes the text "No existe compañía".
                        if (_CompaniaInfo != null)
                        {
                            temp_Nombre = _CompaniaInfo.RazonSocial;
                        }

                        //Generamos el concentrado
                        if (Article == CLS_Enums_Info.ArticleType.Articulo69)
                            DT_Result_Bitacora = Art69BAL.GetHistorialSucursales(Configuracion_Cnn, temp_Nombre, dr["FechaInicio"].ToString(), "769");
                        else
                            DT_Result_Bitacora = Art69BAL.GetHistorialSucursales(Configuracion_Cnn, temp_Nombre, dr["FechaInicio"].ToString(), "769B");

                        // The history query takes the division connection, the company name, the
                        // row's FechaInicio and a literal chosen by article; a null result is
                        // retried once with a third literal on the same connection, and a null
                        // from that retry ends in the catch at Clone or Rows.
                        if (DT_Result_Bitacora == null)
                            DT_Result_Bitacora = Art69BAL.GetHistorialSucursales(Configuracion_Cnn, temp_Nombre, dr["FechaInicio"].ToString(), "1069");

                        // Same schema rule as the report: the first history table fixes
                        // DT_Result_ConcentradoBitacora's columns, and Clone copies no rows.
                        if (DT_Result_ConcentradoBitacora == null || DT_Result_ConcentradoBitacora.Columns.Count == 0)
                            DT_Result_ConcentradoBitacora = DT_Result_Bitacora.Clone();

                        // An empty history adds a zeroed placeholder row before merging, so every
                        // division still shows up in the log view.
                        if (DT_Result_Bitacora.Rows.Count == 0)
                        {
                            AddTableBitacora(temp_Nombre, dr["FechaInicio"].ToString());
                        }

                        DT_Result_ConcentradoBitacora.Merge(DT_Result_Bitacora);
                    }
                }
                _result = true;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Error al cargar la bitacora de concentrado por divisiones : {0}", Ex.Message));
            }


            // Returned even after failure, holding the divisions processed so far.
            return DT_Result_ConcentradoBitacora;
        }

        /// <summary>
        /// Placeholder log row: company name in IdConfig, the second argument in FechaInicio
        /// (callers pass the row's FechaInicio), zero in every count and total column and empty
        /// text in the rest. The schema must contain every column named here, or the DataRow
        /// indexer throws ArgumentException.
        /// </summary>
        private void AddTableBitacora(string temp_Nombre, string ConfigID)
        {
            DataRow _dr = DT_Result_ConcentradoBitacora.NewRow();
            _dr["Division"] = string.Empty;
            _dr["IdConfig"] = temp_Nombre;
            _dr["Archivos"] = 0;
            _dr["TotalEmitidoVigenteSAT"] = 0;
            _dr["TotalEmitidoNoVigenteSAT"] = 0;
            _dr["TotalEmitidoNoEncontradoSAT"] = 0;
            _dr["TotalEmitido"] = 0;
            _dr["TotalRecibidoVigenteSAT"] = 0;
            _dr["TotalRecibidoNoVigenteSAT"] = 0;
            _dr["TotalRecibidoNoEncontradoSAT"] = 0;
            _dr["TotalRecibido"] = 0;
            _dr["EmitidoNoAfectado"] = 0;
            _dr["EmitidoSatVigente"] = 0;
            _dr["EmitidoSatCancelado"] = 0;
            _dr["RecibidoNoAfectado"] = 0;
            _dr["RecibidoSatVigente"] = 0;
            _dr["RecibidoSatCancelado"] = 0;
            _dr["TotalGeneral"] = 0;
            _dr["FechaVerificacion"] = string.Empty;
            _dr["Accion"] = string.Empty;
            _dr["ID"] = string.Empty;
            _dr["FechaInicio"] = ConfigID;
            DT_Result_ConcentradoBitacora.Rows.Add(_dr);
        }

        /// <summary>
        /// Carga la vista por defecto
        /// </summary>
        /// <param name="Origen">Origen del 69</param>
        /// <param name="CurrentArticle">Artículo actual</param>
        /// <param name="TipoVerificacion">Tipo de verificación</param>
        public virtual void LoadDefaultValues(CLS_Enums_Info.OriginType Origen, int CurrentArticle, CLS_Enums_Info.VerificationType TipoVerificacion)
        {
            // Form-only wrapper. CurrentArticle arrives as an int and is compared with the
            // converted enum inside LoadDefaultValuesA69.
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => LoadDefaultValuesA69(Origen, CurrentArticle, TipoVerificacion)));
                }
            }
        }
        /// <summary>
        /// Cambiar estatus de investigación de un artículo 69, 69 B
        /// </summary>
        /// <param name="TempGridCheckMark">Información de la caja de selección múltiple de la grid</param>
        /// <param name="Estatus">Estatus a cambiar</param>
        /// <param name="CurrentArticle">Articulo actual</param>
        /// <param name="TypeGenInd">Radio Button para distinguir Si es Individual o General</param>
        public virtual void CambiarEstatusInvestigacion(GridCheckBoxRowSelector TempGridCheckMark, string Estatus, CLS_Enums_Info.ArticleType CurrentArticle, CLS_Enums_Info.GeneralOrIndividual TypeGenInd, DataTable dt)
        {
            if (this.LorvavexProcess != null)
            {
                if (this.LorvavexProcess.FORM)
                {
                    callback.RunMethod(new System.Threading.Thread(() => CambiarEstatusInvestigacionLN(TempGridCheckMark, Estatus, CurrentArticle, TypeGenInd, dt)));
                }
            }
        }

        /// <summary>
        /// Obtiene la ultima verificación realizada de la lista negra.
        /// </summary>
        /// <param name="CurrentArticle">CurrentArticle.</param> 
        /// <param name="_result"></param>
        /// <returns></returns>
        public string UltimaVerificacion(CLS_Enums_Info.ArticleType CurrentArticle, ref bool _result)
        {
            try
            {
                // Reads the last log entry for the article's literal code and returns its
                // FechaVerificacion through ToString, or an empty string when none exists. A found
                // entry leaves _result unwritten, so it keeps the caller's value; every caller
                // passes true from a previous checked step.
                CLS_HistorialVerificacionArticulo69Info hv = new CLS_HistorialVerificacionArticulo69Info();
                CLS_HistorialVerificacionArticulo69BAL Art69BAL = new CLS_HistorialVerificacionArticulo69BAL();
                string Art69Str = string.Empty;
                if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    Art69Str = "769";
                }
                else
                {
                    Art69Str = "769B";
                }
                hv = Art69BAL.GetLasHistorial(Art69Str);

                if (hv != null)
                {
                    return hv.FechaVerificacion.ToString();
                }
                else
                {
                    _result = true;
                    return string.Empty;
                }
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Error al obtener la última verificación realizada. : {0}", Ex.Message));

                return string.Empty;
            }
        }

        /// <summary>
        /// Obtiene los valores del formulario. Si es general o individual y presenta los combos con sus configuraciones default del articulo 69
        /// </summary>
        /// <param name="Origen">Origen de consulta.</param> 
        /// <param name="CurrentArticle">articulo actual.</param> 
        /// <param name="TipoVerificacion">Tipo de verificación.</param>
        public virtual void LoadDefaultValuesA69(CLS_Enums_Info.OriginType Origen, int CurrentArticle, CLS_Enums_Info.VerificationType TipoVerificacion)
        {
            bool _result = true; string ultimaVerificacion;
            // The connection is opened before the try, so an Open failure propagates to the thread
            // instead of going through StopByError; once inside, it is shared by ref with the grid
            // loaders and closed in finally.
            SqlConnection Connection = new SqlConnection(ConnectionString);
            Connection.Open();
            try
            {
                ////Para que no haya problemas al actualizar limpiamos la bitácora y la tabla final
                if (dtResultIndividual != null)
                    dtResultIndividual.Dispose();
                this.dtResultIndividual = new DataTable();
                if (dtResultGeneral != null)
                    dtResultGeneral.Dispose();
                this.dtResultGeneral = new DataTable();

                if (CurrentArticle == Convert.ToInt32(CLS_Enums_Info.ArticleType.Articulo69))
                {
                    ////Carga el grid
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "StepGeneric",
                        MssgDet = "Cargando el grid de verificación individual",
                        MssgGral = "Realizando proceso"
                    });

                    DataTable _dt111 = LoadGridIndividualA69(Origen, CLS_Enums_Info.LoadType.CargarGrid, ref _result, ref Connection);
                    if (!_result)
                        throw new Exception();
                    this.dtResultIndividual = _dt111;

                    ////Regresamos la tabla al formulario 
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_GridIndividual_",
                        TableValue = dtResultIndividual
                    });

                    ////Carga el grid
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "StepGeneric",
                        MssgDet = "Cargando el grid de verificación general",
                        MssgGral = "Realizando proceso"
                    });

                    DataTable _dt12 = LoadGridGeneralA69(CLS_Enums_Info.LoadType.CargarGrid, TipoVerificacion, CLS_Enums_Info.OriginType.Todos, ref _result, ref Connection);
                    if (!_result)
                        throw new Exception();
                    this.dtResultGeneral = _dt12;

                    ////Regresamos la tabla al formulario
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_GridGeneral_",
                        TableValue = dtResultGeneral
                    });

                    string _UltimaVerificacion = UltimaVerificacion(CLS_Enums_Info.ArticleType.Articulo69, ref _result);
                    if (!_result)
                        throw new Exception();
                    ultimaVerificacion = _UltimaVerificacion;

                    ////Ultima verificación artículo 69 
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_UltimaVerificacion",
                        StrValue = ultimaVerificacion
                    });

                    ////Carga la ultima fecha de descarga
                    UltimaFechaDescarga(TipoVerificacion, ref _result);
                    if (!_result)
                        throw new Exception();
                }
                else
                {
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "StepGeneric",
                        MssgDet = "Cargando el grid de verificación individual",
                        MssgGral = "Realizando proceso"
                    });

                    // The 69B individual grid gets an empty RFC filter here, as it also does after
                    // a validation run.
                    this.dtResultIndividual = LoadGridIndividualA69B(Origen, CLS_Enums_Info.LoadType.CargarGrid, TipoVerificacion, string.Empty, ref _result, ref Connection);
                    if (!_result)
                        throw new Exception();

                    //Regresamos la tabla al formulario 
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_GridIndividual_",
                        TableValue = dtResultIndividual
                    });

                    ////Carga el grid
                    this.dtResultGeneral = LoadGridGeneralA69B(CLS_Enums_Info.LoadType.CargarGrid, TipoVerificacion, CLS_Enums_Info.OriginType.Todos, ref _result, ref Connection);
                    if (!_result)
                        throw new Exception();

                    ////Regresamos la tabla al formulario
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_GridGeneral_",
                        TableValue = dtResultGeneral
                    });

                    //ultima verificación 69-b
                    string _UltimaVerificacion = UltimaVerificacion(CLS_Enums_Info.ArticleType.Articulo69B, ref _result);
                    if (!_result)
                        throw new Exception();

                    ultimaVerificacion = _UltimaVerificacion;
                    ////Ultima verificación artículo 69-B
                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_UltimaVerificacion",
                        StrValue = ultimaVerificacion
                    });

                    ////Carga última fecha de descarga
                    UltimaFechaDescarga(TipoVerificacion, ref _result);
                    if (!_result)
                        throw new Exception();
                }

                // Ends with an EndTaskByEventW step fired directly rather than through Finish, so
                // no Finish step is sent and S0Client stays connected.
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "EndTaskByEventW"
                });
                return;
            }
            catch (Exception Ex)
            {
                // Closing an already closed SqlConnection does not throw, so calling Close in both
                // catch and finally causes no error.
                Connection.Close();
                StopByError();
            }
            finally
            {
                Connection.Close();
            }
        }

        /// <summary>
        /// Obtiene la última fecha de descarga de las listas.
        /// </summary>
        /// <param name="VerficationType">Tipo de verificación</param> 
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        public virtual void UltimaFechaDescarga(CLS_Enums_Info.VerificationType VerficationType, ref bool _result)
        {
            try
            {
                string ultimaFecha = string.Empty;
                CLS_BitacoraControl_LN_DAL BitacoraControl = new CLS_BitacoraControl_LN_DAL();
                ValidacionWebService WebService = new ValidacionWebService();
                // Local reads the last download date from the control log; any other type asks the
                // web service summary and takes the first row's timestamp column, leaving an empty
                // string when no rows come back. On success the value is sent as
                // Return_UltimaDescarga before _result is set.
                if (VerficationType == CLS_Enums_Info.VerificationType.Local)
                {
                    ultimaFecha = BitacoraControl.UltimaFechaDescarga();
                }
                else
                {
                    DataTable dt = WebService.GetDownloadSummaryHeader();
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        ultimaFecha = dt.Rows[0]["timestamp"].ToString();
                    }
                }

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_UltimaDescarga",
                    StrValue = ultimaFecha
                });
                _result = true;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Error al obtener la última verificación realizada. : {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Enviar resultados de verificación
        /// </summary>
        /// <param name="IdBitacora">Id de bitacora</param>
        /// <param name="CurrentArticle">Artículo actual</param>
        /// <param name="dt">Tabla con resultados de verificación</param>
        /// <param name="EmailTo">Correo de destino</param>
        /// <param name="EmailCC">Correo de destino copia</param>
        public virtual void SendMailArticle69(int IdBitacora, CLS_Enums_Info.ArticleType CurrentArticle, DataTable dt, string EmailTo, string EmailCC)
        {
            bool _result = true;

            try
            {
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Envíando Excel por correo",
                    MssgGral = "Realizando proceso"
                });

                // Passes this instance's callback, so progress from SendMailArticle reaches the
                // same listener as the rest of the run.
                SendMailArticle(callback, IdBitacora, CurrentArticle, dt, EmailTo, EmailCC, ref _result);

                if (!_result)
                    throw new Exception();

                ////Si es para autmatizar solo termina el proceso
                if (AutoSend)
                {
                    // AutoSend ends with the Finish step alone; otherwise an EndTask step carrying
                    // EndTaskByEventW follows it.
                    Finish();
                }
                else
                {
                    //regresamos
                    Finish("EndTaskByEventW");
                }

                return;
            }
            catch (Exception Ex)
            {
                StopByError();
            }
            finally
            {
                // TaskByE2 fires on every exit, after either the Finish events or StopByError's
                // Finish and ErrorByCall pair.
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "TaskByE2"
                });
            }

        }

        /// <summary>
        /// Envía los correos de resultados de verificaciones de los articulos 69 y 69B.
        /// </summary>
        /// <param name="callback">Callback de la clase donde se manda llamar, es para enviar parametros a la clase que lo manda llamar.</param>
        /// <param name="IdBitacora">Id de bitacora</param>
        /// <param name="CurrentArticle">Artículo actual</param>
        /// <param name="dt">Tabla con resultados de verificación</param>
        /// <param name="EmailTo">Correo de destino</param>
        /// <param name="EmailCC">Correo de destino copia</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        public void SendMailArticle(CLS_BackgroundCallBack callback, int IdBitacora, CLS_Enums_Info.ArticleType CurrentArticle, DataTable dt, string EmailTo, string EmailCC, ref bool _result)
        {
            try
            {
                // The company RFC names the attachment. The configuration is read once as cliConf
                // for the login check and recipients, and again as conf for the SMTP settings used
                // to send.
                CLS_CompaniaInfo CompaniaInfo = new CLS_CompaniaBAL().GetCompaniaInfo();

                ////Lee la configuración del cliente
                CLS_EstuderConfigurationInfo cliConf = new CLS_ClientConfiguration().GetConfig();

                ////Instancia nueva de la clase de articulo 69
                CLS_Articulo69BAL Art69BAL = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL Art69B_BAL = new CLS_Articulo69B_BAL();

                // Mail is sent only when SmtpLogin is non-empty and differs from one fixed
                // literal; otherwise the method records a configuration error and reports _result
                // false without writing a file.
                if (cliConf.SmtpLogin != "email@email.com" && !string.IsNullOrEmpty(cliConf.SmtpLogin))
                {
                    CLS_EstuderConfigurationInfo conf = new CLS_ClientConfiguration().GetConfig();
                    string _CurrentArticle = string.Empty;
                    // The mail body comes from the article's BAL, built for the log entry
                    // IdBitacora.
                    if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                        _CurrentArticle = Art69BAL.GetPlantillaArticulo69(IdBitacora);
                    else
                        _CurrentArticle = Art69B_BAL.GetPlantillaArticulo69B(IdBitacora);

                    string TitleSubject;

                    if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                        TitleSubject = "Acuse verificación articulo 69";
                    else
                        TitleSubject = "Acuse verificación articulo 69-B";

                    // The file name joins the date and time parts without zero padding, so month 1
                    // with day 12 and month 11 with day 2 both give 112, and hour 9 with minute 5
                    // gives 95.
                    string fileName = string.Format("{0}\\{1}\\{2}_Verificacion_Lista_Negra_{3}{4}{5}{6}{7}{8}.xlsx",
                        new object[]{
                        System.Windows.Forms.Application.StartupPath,
                        "Reportes",
                        CompaniaInfo.Rfc,
                        DateTime.Now.Year,
                        DateTime.Now.Month,
                        DateTime.Now.Day,
                        DateTime.Now.Hour,
                        DateTime.Now.Minute,
                        DateTime.Now.Second});

                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "StepGeneric",
                        MssgDet = "Envíando Excel por correo",
                        MssgGral = "Realizando proceso"
                    });

                    Funciones.Funciones BLLFunciones = new Funciones.Funciones();
                    BLLFunciones.ExportExcelXLSX(dt, fileName);

                    List<string> Adjuntos = new List<string>();
                    Adjuntos.Add(fileName);

                    List<string> _EmailTo = new List<string>();
                    List<string> _EmailCC = new List<string>();

                    // Without EmailTo, AdministratorEmail is split on ';' with no trimming or
                    // validation and empty pieces kept, so a trailing ';' adds an empty recipient.
                    // With EmailTo, empty pieces are dropped and EmailCC is read; CC is ignored
                    // otherwise.
                    if (string.IsNullOrEmpty(EmailTo))
                    {
                        if (!string.IsNullOrEmpty(cliConf.AdministratorEmail.ToString()))
                        {
                            var s = cliConf.AdministratorEmail.ToString().Split(';');
                            foreach (var mail in s)
                            {
                                _EmailTo.Add(mail);
                            }
                        }
                        else
                        {
                            _EmailTo.Add(cliConf.SmtpLogin.ToString());
                        }
                    }
                    else
                    {
                        var s = EmailTo.Split(';');
                        foreach (var mail in s)
                        {
                            if (!string.IsNullOrEmpty(mail))
                            {
                                _EmailTo.Add(mail);
                            }
                        }

                        if (!string.IsNullOrEmpty(EmailCC))
                        {
                            var C = EmailCC.Split(';');
                            foreach (var mail in C)
                            {
                                if (!string.IsNullOrEmpty(mail))
                                {
                                    _EmailCC.Add(mail);
                                }
                            }
                        }
                    }

                    callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "StepGeneric",
                        MssgDet = "Envíando Excel por correo",
                        MssgGral = "Realizando proceso"
                    });
                    ////Seccion final
                    if (_EmailCC.Count == 0)
                    { 
                        // The CC overload is used only when CC addresses exist. Both calls use
                        // SmtpLogin as sender and pass TitleSubject in two argument positions.
                        CLS_Email.SendEmailMessage(conf.SmtpServer, conf.SmtpPort, conf.SmtpLogin, conf.SmtpPass,
                        conf.SmtpLogin, TitleSubject, _EmailTo,
                        TitleSubject, _CurrentArticle, false, true, Adjuntos, conf.SmtpSSL);
                    }
                    else
                    {
                        CLS_Email.SendEmailMessage(conf.SmtpServer, conf.SmtpPort, conf.SmtpLogin, conf.SmtpPass,
                        conf.SmtpLogin, TitleSubject, _EmailTo,
                        TitleSubject, _CurrentArticle, false, true, Adjuntos, conf.SmtpSSL, _EmailCC);
                    }

                    ////Eliminar archivo local.
                    try
                    {
                        // The local workbook is deleted after sending; a delete failure adds an
                        // error message to ErrorList.
                        if (File.Exists(fileName))
                        {
                            File.Delete(fileName);
                        }
                    }
                    catch (Exception Ex)
                    {
                        _result = false;
                        AddError(string.Format("Ocurrió un error en el envió de los correos, esto es debido a que no se configuró el servidor de correos en Estuder-Configuración / Apariencia y Sistema / Estilo de correo : {0}", Ex.Message));
                    }
                    _result = true;
                }
                else
                {
                    _result = false;
                    AddError(string.Format("Ocurrió un error en el envió de los correos, esto es debido a que no se configuró el servidor de correos en Estuder-Configuración / Apariencia y Sistema / Estilo de correo : {0}", "No existe configuración de correo."));
                }
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Ocurrió un error en el envió de los correos, esto es debido a que no se configuró el servidor de correos en Estuder-Configuración / Apariencia y Sistema / Estilo de correo : {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Realiza el Acuse de la verificación de los articulos y guarda los cambios en la bitacora
        /// </summary>
        /// <param name="dt">Tabla origen del grid de Artículo 69b</param>
        /// <param name="CurrentArticle">Articulo actual</param>
        /// <param name="TempGridCheckMark">Si es Individual o General</param>
        public void AcuseVerificacionArticulo(DataTable dt, CLS_Enums_Info.ArticleType CurrentArticle, GridCheckBoxRowSelector TempGridCheckMark, string FechaVerificacion)
        {
            try
            {
                List<object> Result = new List<object>();
                string ArticleOrigen = string.Empty;
                // Any article other than Articulo69 uses the 69B literal.
                if (CurrentArticle == CLS_Enums_Info.ArticleType.Articulo69)
                {
                    ArticleOrigen = "769";
                }
                else
                {
                    ArticleOrigen = "769B";
                }
                bool _result = true;

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Actuaizando la Bitácora",
                    MssgGral = "Realizando proceso"
                });
                // The overload returns a list whose first two items go out on GiveBitacora, item 0
                // as Obj and item 1 as text; fewer than two items makes the indexer throw into the
                // catch.
                Result = this.AcuseVerificacionArticulo(ArticleOrigen, dt, CurrentArticle, TempGridCheckMark, FechaVerificacion, ref _result);
                if (!_result)
                    throw new Exception();

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Actuaizando la Bitácora exitosamente...",
                    MssgGral = "Realizando proceso"
                });
                // A 100 ms pause separates the success message from the GiveBitacora result.
                System.Threading.Thread.Sleep(100);
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "GiveBitacora",
                    Obj = Result[0],
                    StrValue = Result[1].ToString()
                });
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Finish"
                });
            }
            catch (Exception Ex)
            {
                StopByError();
            }
            finally
            {
                // The finally fires Finish again, so a successful run sends Finish twice and a
                // failed one sends StopByError's pair followed by another Finish. Apart from
                // StopByError these are fired directly, so S0Client is not disconnected.
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Finish"
                });
            }
        }

        /// <summary>
        /// Realiza el Acuse de la verificación de los articulos y guarda los cambios en la bitacora
        /// </summary>
        /// <param name="dt">Tabla origen del grid de Articulo 69</param>
        /// <param name="CurrentArticle">Articulo actual</param>
        /// <param name="TempGridCheckMark">Si es Individual o General</param>
        public List<object> AcuseVerificacionArticulo(string Acuse, DataTable dt, CLS_Enums_Info.ArticleType CurrentArticle, GridCheckBoxRowSelector TempGridCheckMark, string FechaVerificacion, ref bool _result)
        {
            // Thin wrapper over CLS_VerificationBAL.AcuseVerificacion69; on failure it returns the
            // empty list created here, not null.
            List<object> Result = new List<object>();
            try
            {
                CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
                Result = VerificationBAL.AcuseVerificacion69(Acuse, dt, CurrentArticle, TempGridCheckMark, FechaVerificacion);
                _result = true;
                return Result;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Ocurrió un error al realizar el acuse {0}", Ex.Message));
                return Result;
            }
        }
        /// <summary>
        /// Refreshes dtResultGeneral with the updated table whichever grid was edited; TypeGenInd
        /// only chooses which Return step carries it.
        /// </summary>
        public virtual void CambiarEstatusInvestigacionLN(GridCheckBoxRowSelector TempGridCheckMark, string Estatus, CLS_Enums_Info.ArticleType CurrentArticle, CLS_Enums_Info.GeneralOrIndividual TypeGenInd, DataTable dt)
        {
            try
            {
                bool _result = true;

                ////Para que no haya problemas al actualizar limpiamos la bitácora y la tabla final
                if (dtResultGeneral != null)
                    dtResultGeneral.Dispose();
                this.dtResultGeneral = new DataTable();

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Actualizando estatus de investigación",
                    MssgGral = "Realizando proceso"
                });
                DataTable _dt = CambiarEstatusInvestigacionLN(TempGridCheckMark, Estatus, CurrentArticle, TypeGenInd, dt, ref _result);
                // Assigned before the result check, so on failure dtResultGeneral becomes null.
                this.dtResultGeneral = _dt;
                if (!_result)
                    throw new Exception();

                if (TypeGenInd == CLS_Enums_Info.GeneralOrIndividual.Individual)
                {
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_GridIndividual_",
                        TableValue = dtResultGeneral
                    });
                }
                else
                {
                    this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "Return_GridGeneral_",
                        TableValue = dtResultGeneral
                    });
                }

                Finish("EndTaskByEventW");
            }
            catch (Exception Ex)
            {
                StopByError();
            }
        }

        /// <summary>
        /// Actualiza el estatus de la investigación.
        /// </summary>
        /// <param name="TempGridCheckMark">Información de la caja de selección múltiple de la grid</param>
        /// <param name="Estatus">Estatus a cambiar</param> 
        /// <param name="TypeGenInd">Radio Button para distinguir Si es Individual o General</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <returns>Tabla con el estatus actualizado</returns>
        public DataTable CambiarEstatusInvestigacionLN(GridCheckBoxRowSelector TempGridCheckMark, string Estatus, CLS_Enums_Info.ArticleType CurrentArticle, CLS_Enums_Info.GeneralOrIndividual TypeGenInd, DataTable dt, ref bool _result)
        {
            try
            {
                CLS_EstatusInvestigacionBAL EstatusInvestigacionBAL = new CLS_EstatusInvestigacionBAL();
                // Returns the table the BAL produced after applying Estatus using the grid
                // selection; null on failure.
                DataTable _dt2 = EstatusInvestigacionBAL.CambiarEstatusInvestigacion(TempGridCheckMark, Estatus, CurrentArticle, dt);
                _result = true;
                return _dt2;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Ocurrió un error al cambiar estatus : {0}", Ex.Message));
                return null;
            }
        }

        /// <summary>
        /// Consulta de historial de los articulos.
        /// </summary>
        public void GetHistorialArticulo(string RFCs, CLS_Enums_Info.ArticleType CurrentArticle)
        {
            try
            {
                DataTable dt = new DataTable();
                bool _result3 = true;
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Realizando la consulta del historico",
                    MssgGral = "Realizando proceso"
                });
                DataTable _dt3 = GetHistorialArticulo(RFCs, CurrentArticle, ref _result3);
                if (!_result3)
                    throw new Exception();

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return",
                    TableValue = _dt3
                });
                Finish("EndTaskByEventW");
            }
            catch (Exception Ex)
            {
                StopByError();
            }
        }

        /// <summary>
        /// Consulta de historial de los articulos.
        /// </summary>
        public void GetHistorialArticulo(string ListRFCs)
        {
            try
            {
                DataTable dt = new DataTable();
                DataTable dt1 = new DataTable();
                bool _result3 = true;
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Realizando la consulta del historico del Artículo 69",
                    MssgGral = "Realizando proceso"
                });
                // The 69 history is queried first, then 69B; the 69B table is sent as Defined
                // before the 69 table is sent as Return, and then the task ends.
                DataTable _dt3 = GetHistorialArticulo(ListRFCs, CLS_Enums_Info.ArticleType.Articulo69, ref _result3);
                if (!_result3)
                    throw new Exception();

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Realizando la consulta del historico del Artículo 69-B",
                    MssgGral = "Realizando proceso"
                });
                dt1 = GetHistorialArticulo(ListRFCs, CLS_Enums_Info.ArticleType.Articulo69B, ref _result3);
                if (!_result3)
                    throw new Exception();

                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Defined",
                    TableValue = dt1
                });
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return",
                    TableValue = _dt3
                });
                Finish("EndTaskByEventW");
            }
            catch (Exception Ex)
            {
                StopByError();
            }
        }

        /// <summary>
        /// Consulta de historial de bitacora.
        /// </summary>
        /// <param name="RFCs">Lista de RFCs separados por coma, para la consulta de verificación.</param> 
        /// <param name="CurrentArticle">Articulo actual</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <returns></returns>
        public DataTable GetHistorialArticulo(string RFCs, CLS_Enums_Info.ArticleType CurrentArticle, ref bool _result)
        {
            // RFCs are passed through to ConsultarHistorialArticulo as given.
            try
            {
                CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
                DataTable _dt4 = VerificationBAL.ConsultarHistorialArticulo(RFCs, CurrentArticle);
                _result = true;
                return _dt4;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Ocurrió un error al consultar el historial de verificación : {0}", Ex.Message));

                return null;
            }
        }

        /// <summary>
        /// Busca conresultado por RFC.
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="RFCs">RFCs a buscar.</param>
        /// <param name="TipoVerificacion">Tipo de verificación a realizar</param>
        public virtual void ValidateIndividualArticulo69(CLS_Enums_Info.OriginType Origen, string RFCs, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            bool _result = true;

            // A new downloader per run, tagged with IDProcess_SZ; its own ErrorList is copied into
            // this one when one of its steps fails.
            CLS_DownloadBL download = new CLS_DownloadBL(IDProcess_SZ);

            CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
            SqlConnection Connection = new SqlConnection(ConnectionString);
            this.NumeroPaso = "1";
            this.DescripcionPaso = "Guardamos en la bitácora";
            // The log entry is created before the connection opens and outside the try, with no
            // result table and id 0; the returned id becomes BitacoraId. An exception here or from
            // Open leaves the method without StopByError or Return_IdBitacora.
            this.BitacoraId = VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69, null, 0, null);
            Connection.Open();
            try
            {
                this.NumeroPaso = "$";
                this.DescripcionPaso = "Importar libro de Art 69-B";
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });

                // Step sequence: download the layout, validate the imported book in the
                // DsArticulos dataset, validate stored procedures, run the check on the shared
                // connection, reload the grid, read the last verification, then record the result
                // in the log. Any failed step adds its errors and throws to the catch.
                download.DownloadLayout(CLS_DownloadBL.ListType.Art69, ref _result);
                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "2";
                this.DescripcionPaso = "Importar libro";
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });
                
                download.ValidateBookArticulos69And69B("DsArticulos", ref _result);
                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Validamos procedimentos almacenados";
                download.ValidateStoreProcedure("DsArticulos", ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "3";
                this.DescripcionPaso = "Comprobar timbres y folios";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Comprobando que los timbres y folios con la factura",
                    MssgGral = "Realizando proceso"
                });

                // Passes the open connection by ref and the new BitacoraId, so the check runs
                // under this run's log entry.
                ValidateIndividualArticulo69(Origen, RFCs, TipoVerificacion, ref _result, ref Connection, this.BitacoraId, SaveInvoiceV, InvoiceModule);
                if (!_result)
                    throw new Exception();

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Llenamos la grid final";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Llenando el grid del lado derecho",
                    MssgGral = "Realizando proceso"
                });

                //Para que no haya problemas al actualizar limpiamos la tabla final
                if (dtResultIndividual != null)
                    dtResultIndividual.Dispose();
                // Reloads the individual grid in CargarGridVericacion mode on the same connection
                // after the check.
                this.dtResultIndividual = LoadGridIndividualA69(Origen, CLS_Enums_Info.LoadType.CargarGridVericacion, ref _result, ref Connection);

                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_GridIndividual_",
                    TableValue = dtResultIndividual
                });

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Ultima verificacion";

                string ultimaVerificacion = UltimaVerificacion(CLS_Enums_Info.ArticleType.Articulo69, ref _result);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_UltimaVerificacion",
                    StrValue = ultimaVerificacion
                });

                // Passes the existing BitacoraId and the result table, where the first call passed
                // 0 and null.
                VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69, dtResultIndividual, this.BitacoraId, null);
                Finish("EndTaskByEventW");
                return;
            }
            catch (Exception Ex)
            {
                StopByError();
            }
            finally
            {
                // The finally closes the connection and reports BitacoraId on every exit from the
                // try, including after StopByError.
                Connection.Close();
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_IdBitacora",
                    IntValue = this.BitacoraId
                });
            }
        }

        /// <summary>
        /// Busca conresultado por Posición Actual
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="TipoVerificacion">Tipo de verificación a realizar</param>
        public virtual void ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            bool _result = true;

            // Same step sequence as ValidateIndividualArticulo69, but the check covers the whole
            // list for Origen and the general grid is reloaded.
            CLS_DownloadBL download = new CLS_DownloadBL(IDProcess_SZ);

            CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
            SqlConnection Connection = new SqlConnection(ConnectionString);
            this.NumeroPaso = "1";
            this.DescripcionPaso = "Guardamos en la bitácora";
            this.BitacoraId = VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69, null, 0, null);
            Connection.Open();
            try
            {
                DataTable dt1 = new DataTable();

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Importar libro de Art 69-B";
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });

                download.DownloadLayout(CLS_DownloadBL.ListType.Art69, ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "2";
                this.DescripcionPaso = "Importar libro";
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });
                download.ValidateBookArticulos69And69B("DsArticulos", ref _result);
                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Validamos procedimentos almacenados";
                download.ValidateStoreProcedure("DsArticulos", ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "3";
                this.DescripcionPaso = "Comprobar timbres y folios";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Comprobando que los timbres y folios con la factura",
                    MssgGral = "Realizando proceso"
                });

                ValidateGeneralArticulo69ByList(Origen, TipoVerificacion, ref _result, ref Connection, this.BitacoraId, SaveInvoiceV, InvoiceModule);
                if (!_result)
                    throw new Exception();

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Llenamos la grid final";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Llenando el grid del lado derecho",
                    MssgGral = "Realizando proceso"
                });

                //Para que no haya problemas al actualizar limpiamos la tabla final
                if (dtResultGeneral != null)
                    dtResultGeneral.Dispose();
                this.dtResultGeneral = LoadGridGeneralA69(CLS_Enums_Info.LoadType.CargarGridVericacion, TipoVerificacion, Origen, ref _result, ref Connection);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_GridGeneral_",
                    TableValue = dtResultGeneral
                });

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Ultima verificacion";

                string ultimaVerificacion = UltimaVerificacion(CLS_Enums_Info.ArticleType.Articulo69, ref _result);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_UltimaVerificacion",
                    StrValue = ultimaVerificacion
                });

                VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, string.Empty, CLS_Enums_Info.ArticleType.Articulo69, dtResultGeneral, this.BitacoraId, null);

                Finish("EndTaskByEventW");
                return;
            }
            catch (Exception Ex)
            {
                StopByError();
            }
            finally
            {
                Connection.Close();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_IdBitacora",
                    IntValue = this.BitacoraId
                });
            }
        }

        /// <summary>
        /// Busca conresultado por RFC.
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="RFCs">RFCs a buscar.</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        /// <returns></returns>
        public string ValidateIndividualArticulo69(CLS_Enums_Info.OriginType Origen, string RFCs, CLS_Enums_Info.VerificationType TipoVerificacion, ref bool _result, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Returns an empty string on success and null on failure; the caller throws before
            // using a null.
            try
            {
                string a = string.Empty;
                CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();

                VerificationBAL.ValidateIndividualArticulo69(Origen, RFCs, TipoVerificacion, ref Connection, IdB, SaveInvoiceV, InvoiceModule);
                _result = true;
                return a;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al comprobar los timbres y folios con la base de datos de IP_Facturas : {0}", Ex.Message));

                return null;
            }
        }

        /// <summary>
        /// Validar general de todos los que se encuentren en la lista.
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="TipoVerificacion">Tipo de verificación a realizar</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        public void ValidateGeneralArticulo69ByList(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, ref bool _result, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Same wrapper shape: the BAL call uses the caller's open connection, and any
            // exception becomes _result false plus an ErrorList entry.
            try
            {
                CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
                VerificationBAL.ValidateGeneralArticulo69ByList(Origen, TipoVerificacion, ref Connection, IdB, SaveInvoiceV, InvoiceModule);
                _result = true;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al comprobar los timbres y folios con la base de datos de IP_Facturas : {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Llena el grid individual.
        /// </summary>
        /// <param name="Origen">Origen de consulta</param>
        /// <param name="Verificacion">Define si es cargar el grid solamente o solo la verificacion.</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        /// <returns></returns>
        public DataTable LoadGridIndividualA69(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.LoadType Verificacion, ref bool _result, ref SqlConnection Connection)
        {
            // Wrapper shape shared by the grid loaders: the BAL call uses the caller's open
            // connection, and any exception becomes _result false, an ErrorList entry and a null
            // table.
            try
            {
                CLS_Articulo69BAL Articulo69BAL = new CLS_Articulo69BAL();

                DataTable dt = Articulo69BAL.LoadGridIndidualA69(Origen, Verificacion, Connection);
                _result = true;
                return dt;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al cargar los resultados en el lado derecho : {0}", Ex.Message));

                return null;
            }
        }

        /// <summary>
        /// Llena el grid General.
        /// </summary>
        /// <param name="Origen">Origen de consulta clientes, proveedores o ambos.</param>
        /// <param name="TipoVerificacion">Define si son local o webservice</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        public DataTable LoadGridGeneralA69(CLS_Enums_Info.LoadType Verificar, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.OriginType Origen, ref bool _result, ref SqlConnection Connection)
        {
            try
            {
                CLS_Articulo69BAL Articulo69BAL = new CLS_Articulo69BAL();

                DataTable dt = Articulo69BAL.LoadGridGeneralA69(Verificar, TipoVerificacion, Origen, Connection);
                _result = true;
                return dt;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al cargar los resultados en el lado derecho : {0}", Ex.Message));

                return null;
            }
        }

        /// <summary>
        /// Busca conresultado por RFC.
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="RFCs">RFCs a buscar.</param>
        /// <param name="TipoVerificacion">Tipo de verificación a realizar</param>
        public virtual void ValidateIndividualArticulo69B(CLS_Enums_Info.OriginType Origen, string RFCs, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Mirrors ValidateIndividualArticulo69 with the Art69B layout and the DsArticulosB
            // dataset.
            bool _result = true;

            CLS_DownloadBL download = new CLS_DownloadBL(IDProcess_SZ);

            CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
            SqlConnection Connection = new SqlConnection(ConnectionString);
            this.NumeroPaso = "1";
            this.DescripcionPaso = "Guardamos en la bitácora";
            this.BitacoraId = VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69B, null, 0, null);
            Connection.Open();
            try
            {
                string a2 = string.Empty;

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Importar libro de Art 69-B";

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });

                download.DownloadLayout(CLS_DownloadBL.ListType.Art69B, ref _result);
                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "2";
                this.DescripcionPaso = "Importar libro";
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });

                download.ValidateBookArticulos69And69B("DsArticulosB", ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Validamos procedimentos almacenados";
                download.ValidateStoreProcedure("DsArticulosB", ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "3";
                this.DescripcionPaso = "Comprobar timbres y folios";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Comprobando que los timbres y folios con la factura",
                    MssgGral = "Realizando proceso"
                });

                // a2 is the helper's return value, empty on success, so the grid reload below
                // receives an empty RFC filter.
                a2 = ValidateIndividualArticulo69B(Origen, RFCs, TipoVerificacion, ref _result, ref Connection, this.BitacoraId, SaveInvoiceV, InvoiceModule);
                if (!_result)
                    throw new Exception();

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Llenamos la grid final";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Llenando el grid del lado derecho",
                    MssgGral = "Realizando proceso"
                });

                //Para que no haya problemas al actualizar limpiamos la tabla final
                if (dtResultIndividual != null)
                    dtResultIndividual.Dispose();
                this.dtResultIndividual = LoadGridIndividualA69B(Origen, CLS_Enums_Info.LoadType.CargarGridVericacion, TipoVerificacion, a2, ref _result, ref Connection);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_GridIndividual_",
                    TableValue = dtResultIndividual
                });

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Ultima verificacion";
                string ultimaVerificacion = UltimaVerificacion(CLS_Enums_Info.ArticleType.Articulo69B, ref _result);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_UltimaVerificacion",
                    StrValue = ultimaVerificacion
                });

                VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69B, dtResultIndividual, this.BitacoraId, null);
                Finish("EndTaskByEventW");
                return;
            }
            catch (Exception Ex)
            {
                StopByError();
            }
            finally
            {
                Connection.Close();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_IdBitacora",
                    IntValue = this.BitacoraId
                });

            }
        }

        /// <summary>
        /// Busca conresultado por Posición Actual
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="TipoVerificacion">Tipo de verificación a realizar</param>
        public virtual void ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Mirrors ValidateGeneralArticulo69ByList with the Art69B layout and the DsArticulosB
            // dataset.
            bool _result = true;

            CLS_DownloadBL download = new CLS_DownloadBL(IDProcess_SZ);

            CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
            SqlConnection Connection = new SqlConnection(ConnectionString);
            this.NumeroPaso = "1";
            this.DescripcionPaso = "Guardamos en la bitácora";
            this.BitacoraId = VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69B, null, 0, null);
            Connection.Open();
            try
            {
                DataTable dt1 = new DataTable();
                
                this.NumeroPaso = "$";
                this.DescripcionPaso = "Importar libro de Art 69-B";

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });

                download.DownloadLayout(CLS_DownloadBL.ListType.Art69B, ref _result);
                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "2";
                this.DescripcionPaso = "Importar libro";
                this.callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Importando el libro y cargando tablas",
                    MssgGral = "Realizando proceso"
                });

                download.ValidateBookArticulos69And69B("DsArticulosB", ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Validamos procedimentos almacenados";
                download.ValidateStoreProcedure("DsArticulosB", ref _result);

                if (!_result)
                {
                    AddError(string.Concat(download.ErrorList));
                    throw new Exception();
                }

                this.NumeroPaso = "3";
                this.DescripcionPaso = "Comprobar timbres y folios";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Comprobando que los timbres y folios con la factura",
                    MssgGral = "Realizando proceso"
                });

                ValidateGeneralArticulo69B_ByList(Origen, TipoVerificacion, ref _result, ref Connection, this.BitacoraId, SaveInvoiceV, InvoiceModule);
                if (!_result)
                    throw new Exception();

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Llenamos la grid final";
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "StepGeneric",
                    MssgDet = "Llenando el grid del lado derecho",
                    MssgGral = "Realizando proceso"
                });

                //Para que no haya problemas al actualizar limpiamos la tabla final
                if (dtResultGeneral != null)
                    dtResultGeneral.Dispose();
                this.dtResultGeneral = LoadGridGeneralA69B(CLS_Enums_Info.LoadType.CargarGridVericacion, TipoVerificacion, Origen, ref _result, ref Connection);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_GridGeneral_",
                    TableValue = dtResultGeneral
                });

                this.NumeroPaso = "$";
                this.DescripcionPaso = "Ultima verificacion";
                string ultimaVerificacion = UltimaVerificacion(CLS_Enums_Info.ArticleType.Articulo69B, ref _result);
                if (!_result)
                    throw new Exception();

                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_UltimaVerificacion",
                    StrValue = ultimaVerificacion
                });

                VerificationBAL.GuardarBitacoraVerificacion(0, string.Empty, "769", CLS_Enums_Info.ArticleType.Articulo69B, dtResultGeneral, this.BitacoraId, null);

                Finish("EndTaskByEventW");
                return;
            }
            catch (Exception Ex)
            {
                StopByError();
            }
            finally
            {
                Connection.Close();
                callback.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "Return_IdBitacora",
                    IntValue = this.BitacoraId
                });
            }
        }

        /// <summary>
        /// Busca conresultado por RFC
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="RFCs">RFCs a buscar.</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        /// <returns></returns>
        public string ValidateIndividualArticulo69B(CLS_Enums_Info.OriginType Origen, string RFCs, CLS_Enums_Info.VerificationType TipoVerificacion, ref bool _result, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Returns an empty string on success and null on failure; the caller throws before
            // using a null.
            try
            {
                string a = string.Empty;
                CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();

                VerificationBAL.ValidateIndividualArticulo69B(Origen, RFCs, TipoVerificacion, ref Connection, IdB, SaveInvoiceV, InvoiceModule);
                _result = true;
                return a;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al comprobar los timbres y folios con la base de datos de IP_Facturas : {0}", Ex.Message));

                return null;
            }
        }

        /// <summary>
        /// Validar general de todos los que se encuentren en la lista.
        /// </summary>
        /// <param name="Origen">Origen de consulta 69</param>
        /// <param name="TipoVerificacion">Tipo de verificación a realizar</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        public void ValidateGeneralArticulo69B_ByList(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.VerificationType TipoVerificacion, ref bool _result, ref SqlConnection Connection, int IdB, CLS_Enums_Info.SaveInvoiceTotals SaveInvoiceV, CLS_Enums_Info.InvoicesModule InvoiceModule)
        {
            // Forwards the open connection and BitacoraId to the BAL; failures become _result
            // false and an ErrorList entry.
            try
            {
                CLS_VerificationBAL VerificationBAL = new CLS_VerificationBAL();
                VerificationBAL.ValidateGeneralArticulo69B_ByList(Origen, TipoVerificacion, ref Connection, IdB, SaveInvoiceV, InvoiceModule);
                _result = true;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Ocurrió un error al comprobar los timbres y folios con la base de datos de IP_Facturas : {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Llena el grid General.
        /// </summary>
        /// <param name="Origen">Origen de consulta clientes, proveedores o ambos.</param>
        /// <param name="TipoVerificacion">Define si son local o webservice</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        public DataTable LoadGridGeneralA69B(CLS_Enums_Info.LoadType Verificar, CLS_Enums_Info.VerificationType TipoVerificacion, CLS_Enums_Info.OriginType Origen, ref bool _result, ref SqlConnection Connection)
        {
            // Same loader wrapper for the 69B general grid: null and _result false on any
            // exception.
            try
            {
                CLS_Articulo69B_BAL Articulo69BBAL = new CLS_Articulo69B_BAL();

                DataTable dt = Articulo69BBAL.LoadGridGeneralA69B(Verificar, TipoVerificacion, Origen, Connection);
                _result = true;
                return dt;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Ocurrió un error al cargar los resultados en el lado derecho : {0}", Ex.Message));

                return null;
            }
        }

        /// <summary>
        /// Llena el grid individual.
        /// </summary>
        /// <param name="Origen">Origen de consulta</param>
        /// <param name="Verificacion">Define si es cargar el grid solamente o solo la verificacion.</param>
        /// <param name="_result">Devuelve respuesta si el método se realizó correctamente.</param>
        /// <param name="Connection">Conexión a la BD</param>
        /// <returns></returns>
        public DataTable LoadGridIndividualA69B(CLS_Enums_Info.OriginType Origen, CLS_Enums_Info.LoadType Verificacion, CLS_Enums_Info.VerificationType TipoVerificacion, string RFCs, ref bool _result, ref SqlConnection Connection)
        {
            // Same loader wrapper for the 69B individual grid; RFCs is passed through as the
            // filter.
            try
            {
                CLS_Articulo69B_BAL Articulo69BBAL = new CLS_Articulo69B_BAL();

                DataTable dt = Articulo69BBAL.LoadGridIndidualA69B(Origen, Verificacion, TipoVerificacion, RFCs, Connection);
                _result = true;
                return dt;
            }
            catch (Exception Ex)
            {
                _result = false;
                AddError(string.Format("Hubo un error al cargar los resultados en el lado derecho : {0}", Ex.Message));

                return null;
            }
        }

        #endregion



        #region "Others"

        void S0Client_OnServerZeroConnection(CLS_ServerZeroClient.ConnectionStatus sender)
        {
            // A lost or failed connection records an error and ends the run through StopByError,
            // which calls Disconnect on the client when SERVER0 is set.
            if (!sender.IsConnected)
            {
                AddError("No existe ninguna conexión al server, por favor verificar.");
                this.StopByError();
            }
        }

        void S0Client_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request request)
        {
            // Each response carries the request's id, tying the reply to that request.
            CLS_ServerZeroClient.Response l = new CLS_ServerZeroClient.Response(request.Id);
            switch (request.ResquestType)
            {
                // ESTATUS reports the current step as "NumeroPaso : DescripcionPaso" with the step
                // number as Data. The other known types reply OK with a description and take no
                // other action in this handler; an unrecognised type replies with the response's
                // default values.
                case CLS_ServerZeroClient.eRequestType.ESTATUS:
                    l.OK = true;
                    l.Description = NumeroPaso + " : " + DescripcionPaso;
                    l.Data = NumeroPaso;
                    break;
                case CLS_ServerZeroClient.eRequestType.DETENER_PROCESO:
                    l.OK = true;
                    l.Description = "Se mandó detener este proceso";
                    break;
                case CLS_ServerZeroClient.eRequestType.INICIAR_PROCESO:
                    l.OK = true;
                    l.Description = "Se y empezó la verficación";
                    break;
                case CLS_ServerZeroClient.eRequestType.LoadConfig:
                    l.OK = true;
                    l.Description = "Se mandó cargar la configuración";
                    break;
            }
            // Timestamp in UTC; every request gets a response sent back, including an unrecognised
            // type.
            l.ResponseDate = DateTime.UtcNow;
            this.S0Client.SendResponse(l);
        }

        void Callback_GralCallback(object sender, CLS_BackgroundResponse e)
        {
            // GetAndFillConfigDocs steps are dropped; all others reach OnCallback only in form
            // mode, so console runs fire events that nobody receives.
            switch (e.Response.StepCustom)
            {
                case "GetAndFillConfigDocs":
                    break;
                default:
                    if (this.LorvavexProcess != null)
                    {
                        if (this.LorvavexProcess.FORM)
                        {
                            this.OnCallback(this, e.Response);
                        }
                    }
                    break;
            }
        }
        #endregion


    }
}
