/*
 * Downloads the blacklist files and the two layouts from web services, checks book structures and
 * stored procedures, extracts and imports the CSV files, then builds a remote-versus-local
 * summary. The constructors set the process descriptor, hook the background callback and may
 * connect a Server0 client; Start then runs Download inline or on a thread. Each step reports
 * through callback.FireEvent, and callback_CallBack passes these events to OnCallback subscribers
 * only when FORM is set. HasError and ErrorList decide the ending: the log entry opened first is
 * closed in every run and then mailed, and the run ends with StopByError or Finish.
 */
using Ionic.Zip;
#region "Librerias"

using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Net;
#endregion

namespace LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.BusinessLayer.Process
{
    /// <summary>
    /// Task used to update for ProcLorvavex Process
    /// </summary>
    public class CLS_DownloadBL
    {
        //variables
        #region "Variables"
        public string IDProcess_ZS = string.Empty;
        /// <summary>
        /// Process descriptor read by ConnectToServer0, Start, StartForm, the Set* methods and
        /// callback_CallBack; each of them checks it for null first. It is filled by GetProcess or
        /// SetProcess in the constructors.
        /// </summary>
        private CLS_LorvavexProcess_Info _lorvavexProcess;
        /// <summary>
        /// Created only by ConnectToServer0 when the descriptor has SERVER0 set; otherwise it stays
        /// null unless assigned through S0Client, and StopByError and Finish skip Disconnect.
        /// </summary>
        private CLS_ServerZeroClient _s0Client;
        /// <summary>
        /// Created lazily by AddError or StopByError and replaced with an empty list at the start
        /// of each Download; its items are concatenated into the ERROR event and joined with ", "
        /// into the log message.
        /// </summary>
        private List<string> _error;
        private CLS_BitacoraControl_LN_Info _bitacora;
        /// <summary>
        /// Set true by AddError and reset by Download; CloseBitacora uses it to pick the log
        /// status, and Download's finally block uses it to choose between StopByError and Finish.
        /// </summary>
        private bool _hasError;
        /// <summary>
        /// Set only by Start when FORM is false, after Download returns; a FORM run leaves it
        /// unchanged.
        /// </summary>
        private string _result;
        public string ProcessName = string.Empty;


        //Event
        public delegate void Callback(object sender, CLS_BackgroundResponseInfo e);
        /// <summary>
        /// Multicast delegate behind OnCallback; callback_CallBack invokes it for every step except
        /// SLEEP, and only when the descriptor has FORM set.
        /// </summary>
        private Callback _Callback;

        /// <summary>
        /// Selects which pair of web service calls and which XML file names DownloadLayout uses.
        /// </summary>
        public enum ListType
        {
            Art69 = 0,
            Art69B = 1
        }

        // Background
        protected CLS_BackgroundCallBack callback;

        //--Business
        //--Properties
        public EntityObjects.GeneralConfig.CLS_ConfiguracionLNInfo ConfigLNInfo;
        /// <summary>
        /// Source of the general settings; DownloadZip and DownloadLayout call GetGeneralConfigInfo
        /// only while ConfigLNInfo is null, and Download calls it again before extraction,
        /// replacing the object.
        /// </summary>
        public GeneralConfig.CLS_ConfiguracionLNBAL ConfigLN = new GeneralConfig.CLS_ConfiguracionLNBAL();
        //--DataTable
        private DataTable D_VALID69;
        /// <summary>
        /// Remote totals joined to local import totals, built by GetResultImport with CreateTable's
        /// columns; it is sent in the RESULTIMPORT event and summed by DiferenciasDescarga.
        /// D_VALID69 above holds the local totals that CloseBitacora turns into log details.
        /// </summary>
        private DataTable D_RESULTIMPORT;
        /// <summary>
        /// Filled by ResultImport2, or by SendLastResultDownload when it is still null; once set,
        /// SendLastResultDownload keeps it instead of reloading.
        /// </summary>
        private DataTable D_ULTIMABITACORA;
        /// <summary>
        /// Comparison table rebuilt from scratch on each BuildTableVsResult call and sent in the
        /// VSRESULTTABLE event.
        /// </summary>
        private DataTable D_VS;
        #region Parametros Gral
        /// <summary>
        /// GetResultImport copies these as text from the first row of the remote summary header;
        /// they stay empty when the header is null or has no rows, and CloseBitacora writes them
        /// only on success.
        /// </summary>
        public string FHA_CAMBIO_SAT_69 = string.Empty;
        public string FHA_CAMBIO_DOC_69 = string.Empty;
        public string FHA_CAMBIO_SAT_69B = string.Empty;
        public string FHA_CAMBIO_DOC_69B = string.Empty;

        /// <summary>
        /// Updated as Download moves through its steps and read by S0Client_OnResquest to answer
        /// Step requests, so they show the step in progress while the run is active.
        /// </summary>
        public string DescripcionPaso = string.Empty;
        public string NumeroPaso = string.Empty;
        #endregion
        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_DownloadBL()
            : base()
        {
            // An empty id makes GetProcess build a default descriptor with SERVER0 false, so
            // ConnectToServer0 does not connect. SetThread must run before ConnectToServer0
            // because a connection failure calls StopByError, which fires events through callback.
            GetProcess(string.Empty);
            SetThread();
            ConnectToServer0();
            //Clear Parameters
            IDProcess_ZS = string.Empty;
        }
        public CLS_DownloadBL(string IDProcess)
            : base()
        {
            GetProcess(IDProcess);
            SetThread();
            ConnectToServer0();
            IDProcess_ZS = IDProcess;
        }
        public CLS_DownloadBL(LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
            : base()
        {
            // SetProcess copies the caller's descriptor; a non-empty IDProcess overrides PROCESSID
            // and forces SERVER0 true, so the connect that follows is attempted.
            this.SetProcess(_LorvavexProcess, IDProcess);
            this.SetThread();
            this.ConnectToServer0();
            IDProcess_ZS = IDProcess;
        }
        #endregion

        #region "Propiedades
        /// <summary>
        /// Task information
        /// </summary>

        public virtual LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info LorvavexProcess { get { return this._lorvavexProcess; } set { this._lorvavexProcess = value; } }

        /// <summary>
        /// Server0 client
        /// </summary>

        public virtual LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient S0Client { get { return this._s0Client; } set { this._s0Client = value; } }

        /// <summary>
        /// Lista de errores que se generean durante el proceso
        /// </summary>
        public List<string> ErrorList { get { return _error; } set { _error = value; } }

        /// <summary>
        /// Información para registrar en la bitacora que contiene informacion del resultado del proceso ejecutado
        /// </summary>
        public CLS_BitacoraControl_LN_Info BitacoraInfo { get { return _bitacora; } set { _bitacora = value; } }

        /// <summary>
        /// Indicador si hay posibles errores en el proceso
        /// </summary>
        public virtual bool HasError { get { return _hasError; } set { _hasError = value; } }
        public string strResult { get { return _result; } set { _result = value; } }
        #endregion
        #region "Metodos"

        /// <summary>
        /// Connects only when a descriptor exists with SERVER0 set, building the client identity
        /// from the descriptor's id, module, name and description.
        /// </summary>
        public virtual void ConnectToServer0()
        {
            try
            {
                if (this.LorvavexProcess != null)
                {
                    if (this.LorvavexProcess.SERVER0)
                    {
                        CLS_ServerZeroClient.Client_Info _clientInfo = new CLS_ServerZeroClient.Client_Info()
                        {
                            Id = this.LorvavexProcess.PROCESSID,
                            Module = this.LorvavexProcess.MODULE,
                            Name = this.LorvavexProcess.NAME,
                            Description = this.LorvavexProcess.DESCRIPTION

                        };

                        S0Client = new CLS_ServerZeroClient(_clientInfo);
                        // The request handler is attached before Connect is called, so it is
                        // already in place for any request the client raises once connected.
                        S0Client.OnResquest += S0Client_OnResquest;
                        S0Client.Connect(this.LorvavexProcess.SERVER0IP, this.LorvavexProcess.SERVER0PORT, 1000);
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure is recorded and the run is closed at once through the CLOSESLEEP and
                // ERROR events; the constructor still returns normally.
                AddError(string.Format("Error al inicilizar cliente ServerZero: {0}!", ex.Message));
                StopByError();
            }
        }

        /// <summary>
        /// Builds a descriptor only when none exists; if one is already set, IDProcess is ignored
        /// and nothing changes.
        /// </summary>
        public virtual void GetProcess(string IDProcess)
        {
            try
            {

                if (LorvavexProcess == null)
                {
                    LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.Business.Process.CLS_LorvavexProcess_BAL _lorvavexProcessDAL = new Business.Process.CLS_LorvavexProcess_BAL();
                    LorvavexProcess = new CLS_LorvavexProcess_Info()
                    {
                        Id = 1,
                        PROCESSID = string.IsNullOrEmpty(IDProcess) ? "LORVAVEX.LN.1-2018" : IDProcess,
                        MODULE = "LORVAVEX",
                        NAME = "LORVAVEX.LN",
                        DESCRIPTION = "Descarga y Valida Listas Negras",
                        ISAUTO = true,
                        SERVER0 = string.IsNullOrEmpty(IDProcess) ? false : true,
                        FORM = false,
                        SERVER0IP = "127.0.0.1",
                        SERVER0PORT = 3578
                    };
                }

            }
            catch (Exception ex)
            {
                AddError(string.Format("No es posible obtener la información del proceso!. {0}.", ex.Message));
                StopByError();
            }

        }

        /// <summary>
        /// Copies field by field into this instance's own descriptor, creating one if needed, so
        /// later Set* calls change that copy and not the caller's object. A null source leaves the
        /// descriptor as it was, or empty if it was just created.
        /// </summary>
        public virtual void SetProcess(LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info _LorvavexProcess, string IDProcess)
        {
            if (this.LorvavexProcess == null)
            {
                this.LorvavexProcess = new CLS_LorvavexProcess_Info();
            }
            if (_LorvavexProcess != null)
            {
                this.LorvavexProcess.Id = _LorvavexProcess.Id;
                // With IDProcess "P7", PROCESSID becomes "P7" and SERVER0 becomes true whatever
                // the source held; with an empty IDProcess, both come from the source.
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
        /// Same copy as the overload above, but takes PROCESSID and SERVER0 from the source
        /// unchanged.
        /// </summary>
        public virtual void SetProcess(LORVAVEX.MINETRA.Satelites.BlackListsNET.Core.EntityObjects.Process.CLS_LorvavexProcess_Info _LorvavexProcess)
        {
            if (this.LorvavexProcess == null)
            {
                this.LorvavexProcess = new CLS_LorvavexProcess_Info();
            }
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
        /// Every FireEvent in this class goes through the object created here, so this must run
        /// before any step or stop method. Calling it again replaces the object, and events then go
        /// only through the new subscription.
        /// </summary>
        public virtual void SetThread()
        {
            this.callback = new CLS_BackgroundCallBack();
            this.callback.GralCallBack += callback_CallBack;
        }

        /// <summary>
        /// Each of these setters does nothing when no descriptor exists yet.
        /// </summary>
        public virtual void SetIsAuto(bool _IsAuto)
        {
            if (LorvavexProcess != null)
            {
                this.LorvavexProcess.ISAUTO = _IsAuto;
            }
        }

        /// <summary>
        /// Changing SERVER0 after construction neither connects nor disconnects; it only decides
        /// whether StopByError and Finish call Disconnect on an existing client.
        /// </summary>
        public virtual void SetWithServer0(bool _Withserver0)
        {
            if (LorvavexProcess != null)
            {
                this.LorvavexProcess.SERVER0 = _Withserver0;
            }
        }

        /// <summary>
        /// FORM decides whether Start runs Download on a thread and whether callback_CallBack
        /// forwards events to OnCallback.
        /// </summary>
        public virtual void SetWithForm(bool _WithForm)
        {
            if (LorvavexProcess != null)
            {
                this.LorvavexProcess.FORM = _WithForm;
            }
        }

        /// <summary>
        /// Add an excepction message
        /// </summary>
        public virtual void AddError(string _error)
        {
            // Setting HasError here is what makes Download's catch keep the step's own message
            // rather than add a generic one.
            if (ErrorList == null) ErrorList = new List<string>();
            ErrorList.Add(_error);
            HasError = true;
        }

        /// <summary>
        /// Stop task with error
        /// </summary>
        public virtual void StopByError()
        {
            // Ensures string.Concat below gets a list even when StopByError is called before any
            // error was recorded.
            if (ErrorList == null) ErrorList = new List<string>();
            // S0Client is only created when LorvavexProcess is set, so the SERVER0 read here has a
            // process to read from.
            if ((this.S0Client != null) && (this.LorvavexProcess.SERVER0))
            {
                this.S0Client.Disconnect();
            }
            // CLOSESLEEP is fired before ERROR. The message joins errors with no separator: ["A.",
            // "B."] gives "A.B.".
            this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLOSESLEEP" });
            this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Concat(ErrorList) });
        }

        /// <summary>
        /// Same shutdown sequence as StopByError, but ends with a FINISH event carrying the
        /// caller's message instead of the error list.
        /// </summary>
        public virtual void Finish(string _mssg)
        {
            if ((this.S0Client != null) && (this.LorvavexProcess.SERVER0))
            {
                this.S0Client.Disconnect();
            }
            this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLOSESLEEP" });
            this.callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISH", MssgGral = _mssg });
        }
        /// <summary>
        /// With FORM set, Download runs on a new thread through RunMethod and Start returns at once
        /// without touching strResult. Otherwise Download runs on the calling thread and strResult
        /// is built afterwards. A null descriptor does nothing.
        /// </summary>
        public virtual void Start()
        {
            if (LorvavexProcess != null)
            {
                if (LorvavexProcess.FORM)
                {
                    this.callback.RunMethod(new System.Threading.Thread(StartProcess));
                }
                else
                {
                    Download();
                    // Example: log id 42 and no errors gives "Resultado: 42, Estatus: EXISTOSO,
                    // Mensaje: SIN ERRORES EN EL PROCESO"; with errors, the message is the
                    // concatenated ErrorList.
                    strResult = string.Format("Resultado: {0}, Estatus: {1}, Mensaje: {2}", BitacoraInfo.Id, HasError ? "ERROR" : "EXISTOSO", HasError ? string.Concat(ErrorList) : "SIN ERRORES EN EL PROCESO");
                }
            }
        }
        /// <summary>
        /// Only with FORM set, runs GetLastResultVs on a new thread; without FORM nothing happens.
        /// </summary>
        public virtual void StartForm()
        {
            if (LorvavexProcess != null)
            {
                if (LorvavexProcess.FORM)
                {
                    this.callback.RunMethod(new System.Threading.Thread(StartProcess2));
                }
            }
        }
        /// <summary>
        /// Metodo que inicia el procesos de descarga de los archivos de las Listas Negras LORVAVEX.LN
        /// Procesos: 1)Se valida que los libros del layout del nuevo archivo existan
        ///           2)Se descarga el layout y se genera un libro excel temporal
        ///           3)Se valida el nuevo libro contra el que contiene la estructura de la tabla de la BD
        /// </summary>
        public virtual void Download()
        {
            //variables alcance local
            bool result;
            // Thirteen steps run in a fixed order; each reports a STEP event, and a false result
            // jumps to the catch and then the finally block.
            try
            {
                DescripcionPaso = "Descargando archivo zip del webservice...";
                NumeroPaso = "1.0";
                // Clearing the state lets one instance run more than once: a HasError left from an
                // earlier run would suppress the catch's message and force StopByError.
                HasError = false;
                ErrorList = new List<string>();

                // OpenBitacora throws on failure, so no step runs; the catch records its message
                // because HasError is still false, and the finally block still tries to close and
                // mail the log.
                OpenBitacora();
                result = true;
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[1.0] Descargando nuevo layout del WebService...", MssgGral = "Cargando..." });
                string zip = DownloadZip(ref result);

                // Each step records its own message with AddError before reporting false. The bare
                // exception only jumps to the finally block, and the catch below adds its message
                // only when no step recorded one.
                if (!result) throw new Exception();

                DescripcionPaso = "Descargando layout de articulo 69...";
                NumeroPaso = "2.0";

                result = true;
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[2.0] Descargando nuevo layout del WebService...", MssgGral = "Cargando..." });
                // The value returned is the path of the saved last-version XML for article 69,
                // later used by ValidateBookLN and ImportLN.
                string layout69 = DownloadLayout(ListType.Art69, ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Descargando layout de articulo 69B...";
                NumeroPaso = "3.0";

                result = true;
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[3.0] Descargando nuevo layout del WebService...", MssgGral = "Cargando..." });
                string layout69B = DownloadLayout(ListType.Art69B, ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Comparando estructura del libro 1 de layout...";
                NumeroPaso = "4.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[4.0] Validando libros del nuevo layout de la descarga...", MssgGral = "Cargando..." });
                // ValidateBookLN reads ConfigLNInfo.IdProject, which DownloadZip loaded in step 1;
                // moving this check ahead of the downloads would leave ConfigLNInfo unset.
                ValidateBookLN(layout69, "Articulo69", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Comparando estructura del libro 2 de layout...";
                NumeroPaso = "5.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[5.0] Validando libros del nuevo layout de la descarga...", MssgGral = "Cargando..." });
                ValidateBookArticulos69And69B("Articulo69", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Validando stored procedure del articulo 69...";
                NumeroPaso = "6.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[6.0] Validando Stored Procedure de la tabla del nuevo archivo CSV...", MssgGral = "Cargando..." });
                // Steps 4 to 6 check article 69, and steps 7 to 9 repeat the same three checks for
                // 69B.
                ValidateStoreProcedure("Articulo69", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Comparando estructura del libro 1 de archivo CSV...";
                NumeroPaso = "7.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[7.0] Validando libros del nuevo archivo CSV...", MssgGral = "Cargando..." });
                ValidateBookLN(layout69B, "Articulo69B", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Comparando estructura del libro 2 de archivo CSV...";
                NumeroPaso = "8.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[8.0] Validando libros del nuevo archivo CSV...", MssgGral = "Cargando..." });
                ValidateBookArticulos69And69B("Articulo69B", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Validando stored procedure del artículo 69...";
                NumeroPaso = "9.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[9.0] Validando Stored Procedure de la tabla del nuevo archivo CSV...", MssgGral = "Cargando..." });
                ValidateStoreProcedure("Articulo69B", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Extrae y concatena archivos csv";
                NumeroPaso = "10.0";
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[10.0] Extrae y concatena archivos csv....", MssgGral = "Cargando..." });
                string pathCsv69 = string.Empty, pathCsv69B = string.Empty;
                // The settings are reloaded just before extraction, so ExtractZip uses the current
                // DirDescargaCSV even if it changed after step 1.
                ConfigLNInfo = ConfigLN.GetGeneralConfigInfo();
                // On success both outputs are full paths under DirDescargaCSV, one for each CSV
                // found in the zip.
                ExtractZip(zip, ref pathCsv69, ref pathCsv69B, ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Importando archivo CSV al libro 1...";
                NumeroPaso = "11.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[11.0] Importando nuevo libro con información del archivo CSV...", MssgGral = "Cargando..." });
                // The CSV is imported using the layout XML downloaded for the same article in step
                // 2 or 3.
                ImportLN(pathCsv69, layout69, "Articulo69", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Importando archivo CSV al libro 2...";
                NumeroPaso = "12.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[12.0] Importando nuevo libro con información del articulo 69B...", MssgGral = "Cargando..." });
                ImportLN(pathCsv69B, layout69B, "Articulo69B", ref result);

                if (!result) throw new Exception();

                DescripcionPaso = "Obteniendo resumen de la descarga...";
                NumeroPaso = "13.0";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "[13.0] Obteniendo resumen de la descarga...", MssgGral = "Cargando..." });

                // Besides the result table, this sets D_VALID69 and the four FHA_CAMBIO fields
                // that CloseBitacora writes into the log on success.
                GetResultImport(ref result);
                if (!result) throw new Exception();

                // RESULTIMPORT is sent only when every step succeeded.
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "RESULTIMPORT", TableValue = D_RESULTIMPORT });
            }
            catch (Exception ex)
            {
                if (!HasError) AddError(ex.Message);
                HasError = true;
            }
            finally
            {
                // Runs on both success and failure. If CloseBitacora throws, SendMail in the same
                // try is skipped. SendMail records its own failures through AddError, so a mail
                // error sets HasError after the log was already closed as successful.
                try
                {
                    CloseBitacora();
                    SendMail();
                }
                catch (Exception exLog)
                {
                    AddError(string.Format("No fue posible cerrar la bitacora. {0}.", exLog.Message));
                }
                // Errors end the run through StopByError. Otherwise the remote-versus-local
                // comparison runs first, and Finish sends FINISH with "Terminado".
                if (HasError)
                {
                    StopByError();
                }
                else
                {
                    // GetLastResultVs fires its own CLOSESLEEP, so a successful run sends
                    // CLOSESLEEP twice before FINISH.
                    GetLastResultVs();
                    Finish("Terminado");
                }
            }
        }

        /// <summary>
        /// Abre la bitacora de un proceso
        /// </summary>
        public virtual void OpenBitacora()
        {
            try
            {
                DateTime dt = DateTime.Now;
                int currentYear = dt.Year, currentMonth = dt.Month, currentDay = dt.Day, currentHour = dt.Hour, currentMin = dt.Minute, currentSecond = dt.Second, currentmmSec = dt.Millisecond;
                // The control number has 17 digits in the form yyyyMMddHHmmssfff, zero-padded; for
                // example hour 9 becomes "09" and millisecond 7 becomes "007".
                String strNControl = currentYear.ToString("D4") + currentMonth.ToString("D2") + currentDay.ToString("D2") + currentHour.ToString("D2") + currentMin.ToString("D2") + currentSecond.ToString("D2") + currentmmSec.ToString("D3");
                BitacoraInfo = new CLS_BitacoraControl_LN_Info()
                {
                    FHA_INICIO = DateTime.Now,
                    FHA_FIN = new DateTime(1900, 1, 1),
                    Evento = "LORVAVEX.LN",
                    Articulo = Convert.ToInt32(EntityObjects.Download.CLS_DownloadInfo.ArticuloLN.Ambos),
                    TipoAccion = Convert.ToInt32(EntityObjects.Download.CLS_DownloadInfo.TipoEventosLN.Descargar),
                    NoControl = strNControl,
                    CorreoEnviado = false,
                    Detalles = new List<CLS_BitacoraControl_LNDET_Info>()
                };

                // The id returned by Save is the key later used by CloseBitacora's update,
                // SendMail and Start's strResult.
                int result = new CLS_BitacoraControl_LN_BAL().Save(BitacoraInfo);
                BitacoraInfo.Id = result;

            }
            catch (Exception ex)
            {
                // Only the message is kept; Download's catch records it as the run's error because
                // no step has added one yet.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Escribe la bitacora de un proceso
        /// </summary>
        public virtual void CloseBitacora()
        {
            try
            {
                // Server0 Step requests answer "FIN - Terminado" from here on.
                DescripcionPaso = "Terminado";
                NumeroPaso = "FIN";

                // On error only the message and status are written, with errors joined by ", ":
                // ["A", "B"] gives "A, B". Dates and details stay as OpenBitacora set them.
                if (HasError)
                {
                    BitacoraInfo.Mensaje = String.Join(", ", ErrorList);
                    BitacoraInfo.Estatus = EntityObjects.CLS_Enums_Info.DownloadEstatus.ERROR.ToString();
                }
                else
                {
                    BitacoraInfo.Mensaje = "SIN ERRORES EN EL PROCESO";
                    BitacoraInfo.Estatus = EntityObjects.CLS_Enums_Info.DownloadEstatus.EXISTOSO.ToString();
                    BitacoraInfo.FHA_CAMBIO_SAT_69 = FHA_CAMBIO_SAT_69;
                    BitacoraInfo.FHA_CAMBIO_DOC_69 = FHA_CAMBIO_DOC_69;
                    BitacoraInfo.FHA_CAMBIO_SAT_69B = FHA_CAMBIO_SAT_69B;
                    BitacoraInfo.FHA_CAMBIO_DOC_69B = FHA_CAMBIO_DOC_69B;

                    CLS_BitacoraControl_LNDET_Info det;
                    List<CLS_BitacoraControl_LNDET_Info> dets = new List<CLS_BitacoraControl_LNDET_Info>();
                    // Details come only from D_VALID69, the local totals loaded by
                    // GetResultImport; if that step did not run, the log gets an empty detail
                    // list.
                    if (this.D_VALID69 != null)
                    {
                        if (this.D_VALID69.Rows.Count > 0)
                        {
                            foreach (DataRow dr in this.D_VALID69.Rows)
                            {
                                det = new CLS_BitacoraControl_LNDET_Info();
                                det.ArticuloLocal = dr["Articulo"].ToString();
                                det.TipoLocal = dr["Tipo"].ToString();
                                // Each total is parsed from its text; an empty or non-numeric cell
                                // throws, the rethrow below reaches Download's finally block, and
                                // it records "No fue posible cerrar la bitacora".
                                det.TOT_DescargadosLocal = Convert.ToInt32(dr["TOT_Descargados"].ToString());
                                det.TOT_EliminadosLocal = Convert.ToInt32(dr["TOT_Eliminados"].ToString());
                                det.GranTotalLocal = Convert.ToInt32(dr["GranTotal"].ToString());
                                dets.Add(det);
                            }
                        }
                    }
                    BitacoraInfo.Detalles = dets;
                }
                // The end time is set on both the error and the success path before the update.
                BitacoraInfo.FHA_FIN = DateTime.Now;
                new CLS_BitacoraControl_LN_BAL().UpdateResul(BitacoraInfo);
            }
            catch (Exception ex)
            {
                // throw with no operand keeps the original stack trace for the caller's handler.
                throw;
            }
        }

        /// <summary>
        /// Realiza la importacion del archivo CSV a la base de datos
        /// </summary>
        public void ImportLN(string _FileCSV, string _FileConfig, string _BookName, ref bool _result)
        {
            // The whole import is delegated to the data layer; any exception becomes a false
            // result with the message recorded.
            try
            {
                DataLayer.Download.CLS_DownloadDAL _DALDownload = new DataLayer.Download.CLS_DownloadDAL();
                _DALDownload.ImportarCSVLN(_FileConfig, _FileCSV, _BookName);

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("No se pudo importar el archivo CSV!. {0}.", ex.Message));
            }
        }

        /// <summary>
        /// Despliega el archivo y lo extrae en el path configurado en Ajustes Generales
        /// </summary>
        public void ExtractZip(string _FileZip, ref string _CSV69, ref string _CSV69B, ref bool _result)
        {
            try
            {
                List<string> ZipFiles = new List<string>();
                using (ZipFile Zip = ZipFile.Read(_FileZip))
                {
                    // A zip with no entries leaves the name list empty, so both Find calls below
                    // return null.
                    if (Zip.Entries != null && Zip.Entries.Count > 0)
                        ZipFiles = Zip.EntryFileNames.ToList();
                    // The trailing separator makes the prefix test match whole folder names. With
                    // base "C:\csv\", an entry "..\x.csv" resolves to "C:\x.csv", fails
                    // StartsWith, and aborts the step.
                    string baseDir = System.IO.Path.GetFullPath(ConfigLNInfo.DirDescargaCSV + @"\");
                    foreach (ZipEntry entry in Zip.Entries)
                    {
                        string target = System.IO.Path.GetFullPath(System.IO.Path.Combine(baseDir, entry.FileName));
                        // Every entry is checked before ExtractAll, so one bad name stops
                        // extraction of all files.
                        if (!target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase))
                            throw new Exception(string.Format("La entrada {0} del archivo Zip queda fuera del directorio de descarga.", entry.FileName));
                    }
                    // Existing files with the same names in the CSV folder are overwritten without
                    // prompting.
                    Zip.ExtractAll(ConfigLNInfo.DirDescargaCSV + @"\", ExtractExistingFileAction.OverwriteSilently);
                    Zip.Dispose();
                }

                // The 69B file is the first name containing "69B"; the 69 file is the first name
                // not containing that name. ["L69.csv", "L69B.csv"] gives "L69B.csv" and
                // "L69.csv". If no name contains "69B", Contains(null) throws
                // ArgumentNullException and the step fails.
                _CSV69B = ZipFiles.Find(x => x.Contains("69B"));
                // A local copy is needed because a lambda cannot capture a ref parameter.
                string csv69BName = _CSV69B;
                _CSV69 = ZipFiles.Find(x => !x.Contains(csv69BName));

                // Names are joined to the same folder root that ExtractAll used.
                _CSV69 = ConfigLNInfo.DirDescargaCSV + @"\" + _CSV69;
                _CSV69B = ConfigLNInfo.DirDescargaCSV + @"\" + _CSV69B;

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("No se pudo extraer el archivo Zip. {0}.", ex.Message));
            }
        }

        /// <summary>
        /// Valida los libros del layout del archivo zip contra los libros del csv concatenado
        /// </summary>
        public virtual void ValidateBookLN(string _FileName, string _TableName, ref bool _result)
        {
            try
            {
                BusinessLayer.Download.CLS_DowloadBAL _DALDownload = new BusinessLayer.Download.CLS_DowloadBAL { CHK = false };
                Funciones.Funciones _Libreria = new Funciones.Funciones();

                // Any table name other than "Articulo69" goes to the second branch.
                if (_TableName == "Articulo69")
                {
                    string ConnectioString = string.Empty;

                    // With a project id above zero, the global connection string is switched to
                    // the project's string for the check and restored in finally, even if the
                    // check throws. Any code reading the global while the check runs sees the
                    // project string.
                    if (ConfigLNInfo.IdProject > 0)
                    {
                        Funciones.Funciones _CNCustomFunction = new Funciones.Funciones();
                        string _ConnectStringS0 = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        string _ConnectString = _CNCustomFunction.NewConnectionString(ConfigLNInfo.IdProject);
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = _ConnectString;
                        try
                        {
                            _Libreria.VerificarCamposLN(_DALDownload.GetBookStructure69("Articulo69", _ConnectString), "Articulo69", _ConnectString);
                        }
                        finally
                        {
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = _ConnectStringS0;
                        }
                    }
                    else
                    {
                        // With IdProject zero or less, the current global connection string is
                        // used unchanged.
                        ConnectioString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        _Libreria.VerificarCamposLN(_DALDownload.GetBookStructure69("Articulo69", ConnectioString), "Articulo69", ConnectioString);
                    }
                }
                else
                {
                    string ConnectioString = string.Empty;
                    // Same swap-and-restore of the global connection string as the branch above.
                    if (ConfigLNInfo.IdProject > 0)
                    {
                        Funciones.Funciones _CNCustomFunction = new Funciones.Funciones();
                        string _ConnectStringS0 = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        string _ConnectString = _CNCustomFunction.NewConnectionString(ConfigLNInfo.IdProject);
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = _ConnectString;
                        try
                        {
                            _Libreria.VerificarCamposLN(_DALDownload.GetBookStructure69B("Articulo69", _ConnectString), "Articulo69", _ConnectString);
                        }
                        finally
                        {
                            LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = _ConnectStringS0;
                        }
                    }
                    else
                    {
                        ConnectioString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                        _Libreria.VerificarCamposLN(_DALDownload.GetBookStructure69B("Articulo69", ConnectioString), "Articulo69", ConnectioString);
                    }
                }

                _result = true;
            }
            catch (Exception ex)
            {
                // Any failure in either branch is recorded as "Error: <message>!." and reported as
                // false.
                _result = false;
                AddError(string.Format("Error: {0}!.", ex.Message));
            }
        }

        /// <summary>
        /// Descarga el archivo xml con layout del servidor y lo almacena temporalmente en la ruta del proceso
        /// </summary>
        public virtual string DownloadLayout(ListType _listType, ref bool _result)
        {
            try
            {

                string result = string.Empty;

                string CVSLocalVersion = string.Empty;
                string CVSLastVersion = string.Empty;


                ValidateSettingsLN.ConsultaConfiguracionesWS _WS = new ValidateSettingsLN.ConsultaConfiguracionesWS();
                // Up to 10 attempts with a 5-second pause after each failure; ten failures wait
                // about 50 seconds plus the call time before the last error message is thrown.
                int _iTotalReintentos = 10;
                #region "Path Definitions"

                //Define ruta para guardar archivo descargado
                if (this.ConfigLNInfo == null) this.ConfigLNInfo = ConfigLN.GetGeneralConfigInfo();

                if (ConfigLNInfo == null) throw new Exception("No es posible obtener los ajustes generales.");
                if (string.IsNullOrEmpty(ConfigLNInfo.DirDescargaXML)) throw new Exception("No es posible obtener los directorios generales de descarga.");

                //Si no existe el directorio de descarga!
                if (!System.IO.Directory.Exists(ConfigLNInfo.DirDescargaXML))
                {
                    System.IO.Directory.CreateDirectory(ConfigLNInfo.DirDescargaXML);
                }
                #endregion

                bool _error = true;
                string _strError = string.Empty;
                bool _bDone = false;

                // The loop ends on the first attempt that finishes every call, or when the
                // attempts run out.
                while (_error && _iTotalReintentos > 0)
                {
                    try
                    {
                        Funciones.Funciones _Libreria = new Funciones.Funciones();

                        if (_listType == ListType.Art69)
                        {
                            // Both the local and the latest structure are saved on every attempt,
                            // but only the latest version's path is returned.
                            CVSLocalVersion = _WS.GetStructureVersionFileSatLocal69();
                            _Libreria.SaveXML("CVSLocalVersion", ConfigLNInfo.DirDescargaXML + @"\", CVSLocalVersion);
                            // The path is set before the latest structure is fetched, and it is
                            // returned only when the whole attempt succeeds.
                            result = ConfigLNInfo.DirDescargaXML + @"\CVSLastVersion.xml";

                            CVSLastVersion = _WS.GetStructureLastVersionLayoutBlackList69();

                            _Libreria.SaveXML("CVSLastVersion", ConfigLNInfo.DirDescargaXML + @"\", CVSLastVersion);
                        }
                        else
                        {
                            // The 69B files carry a "69B" suffix, so both articles' XML files can
                            // sit in the same folder.
                            CVSLocalVersion = _WS.GetStructureVersionFileSatLocal69B();
                            _Libreria.SaveXML("CVSLocalVersion69B", ConfigLNInfo.DirDescargaXML + @"\", CVSLocalVersion);
                            result = ConfigLNInfo.DirDescargaXML + @"\CVSLastVersion69B.xml";

                            CVSLastVersion = _WS.GetStructureLastVersionLayoutBlackList69B();

                            _Libreria.SaveXML("CVSLastVersion69B", ConfigLNInfo.DirDescargaXML + @"\", CVSLastVersion);
                        }

                        _error = false;
                        _bDone = true;
                    }
                    catch (Exception ex)
                    {
                        _strError = ex.Message;
                        _iTotalReintentos--;
                        _bDone = false;
                        System.Threading.Thread.Sleep(5000);
                    }
                }

                // _bDone is false only when every attempt failed; _strError then holds the last
                // attempt's message.
                if (!_bDone)
                    throw new Exception(_strError);

                _result = true;
                return result;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("No se pudo generar archivo xml con el nuevo layout!. {0}.", ex.Message));
                // An empty path is returned on failure; Download stops on the false result, so the
                // empty path is not used.
                return string.Empty;
            }
        }

        /// <summary>
        /// Descarga el archivo zip del servidor y lo almacena en la ruta de descarga de archivos CSV
        /// </summary>
        public virtual string DownloadZip(ref bool _result)
        {
            try
            {
                DescripcionPaso = "Descargando archivo zip del webservice...";
                // Sub-step 1.1 is visible to Server0 Step requests while the zip download runs.
                NumeroPaso = "1.1";
                string strZipPath = string.Empty;

                ValidateSettingsLN.ConsultaConfiguracionesWS _WS = new ValidateSettingsLN.ConsultaConfiguracionesWS();
                int _iTotalReintentos = 10;
                #region "Path Definitions"

                //Define ruta para guardar archivo descargado
                if (this.ConfigLNInfo == null) this.ConfigLNInfo = ConfigLN.GetGeneralConfigInfo();

                if (ConfigLNInfo == null) throw new Exception("No es posible obtener los ajustes generales.");
                // Both folders must be configured, or the step fails before any download starts.
                if (string.IsNullOrEmpty(ConfigLNInfo.DirDescargaCSV)) throw new Exception("No es posible obtener los directorios generales de descarga.");
                if (string.IsNullOrEmpty(ConfigLNInfo.DirDescargaXML)) throw new Exception("No es posible obtener los directorios generales de descarga.");

                //Si no existe el directorio de descarga!
                if (!System.IO.Directory.Exists(ConfigLNInfo.DirDescargaCSV + @"\"))
                {
                    System.IO.Directory.CreateDirectory(ConfigLNInfo.DirDescargaCSV + @"\");
                }



                #endregion

                bool _error = true;
                string _strError = string.Empty;
                bool _bDone = false;

                while (_error && _iTotalReintentos > 0)
                {
                    try
                    {
                        
                        // The zip's URL is requested from the web service again on each attempt.
                        string zipToUnpack = _WS.VerificarURLCVS().ToString();


                        // The file name is the last '/' segment of the URL: "a/b/c.zip" gives
                        // "c.zip". GetFileName also drops any backslash-separated folders left in
                        // it.
                        string[] strPathZip = zipToUnpack.Split('/');
                        string strZipFile = System.IO.Path.GetFileName(strPathZip[strPathZip.Length - 1].ToString());

                        strZipPath = ConfigLNInfo.DirDescargaCSV + @"\" + strZipFile;

                        //Descarga el zip desde la URL
                        DownloadFromURL(zipToUnpack, strZipPath);
                        // After the download, every other file in the CSV folder is deleted, not
                        // only zips, so CSV files from earlier runs are removed before extraction.
                        DeleteZipsExcept(ConfigLNInfo.DirDescargaCSV, strZipPath);

                    


                        _error = false;
                        _bDone = true;
                    }
                    catch (Exception ex)
                    {
                        _strError = ex.Message;
                        _iTotalReintentos--;
                        _bDone = false;
                        System.Threading.Thread.Sleep(5000);
                    }

                }

                if (!_bDone)
                    throw new Exception(_strError);

                _result = true;
                return strZipPath;
            }
            catch (Exception ex)
            {
                _result = false;
                // On failure the step records its message and returns an empty path; Download then
                // stops before using it.
                AddError(string.Format("No se pudo generar archivo xml con el nuevo zip!. {0}.", ex.Message));
                return string.Empty;
            }

        }

        /// <summary>
        /// Descarga archivo desde la URL
        /// </summary>
        public void DownloadFromURL(string URL, string Path)
        {
            // A blocking download straight to Path; any error is rethrown with a prefix naming the
            // VerificarURLCVS call.
            try
            {
                using (WebClient webClient = new WebClient())
                {
                    webClient.DownloadFile(new Uri(URL), Path);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Error al descargar archivo del WebService <<VerificarURLCVS>> " + ex.Message);
            }
        }

        /// <summary>
        /// Keeps only the file whose path string equals FileNoDel exactly. Any exception, such as a
        /// missing folder or a locked file, stops the loop silently, leaving the remaining files in
        /// place.
        /// </summary>
        public void DeleteZipsExcept(string Path, string FileNoDel)
        {
            try
            {
                string[] archivos = System.IO.Directory.GetFiles(Path);
                foreach (string archivo in archivos)
                {
                    if (archivo != FileNoDel)
                        System.IO.File.Delete(archivo);
                }
            }
            catch (Exception)
            {

            }
        }

        /// <summary>
        /// Obtiene el resultado de la importación del archivo de descargas ya procesado CVS, es el mismo que se muestra en la consulta de descarga de documentos públicos en su apartado de resumen del proceso.
        /// </summary>
        public void GetResultImport(ref bool _result)
        {
            try
            {
                //Consulta tabla del servidor
                ValidateRFCNASA.ValidacionWebService _ws = new ValidateRFCNASA.ValidacionWebService();
                // -1 removes the time limit on these web service calls.
                _ws.Timeout = -1;

                DataTable _ValidResult = _ws.GetSummaryDownload();
                DataTable _ValidSummary = _ws.GetDownloadSummaryHeader();


                // The change dates are taken only when the header has at least one row; otherwise
                // the fields keep their earlier values.
                if (_ValidSummary != null)
                {
                    if (_ValidSummary.Rows.Count > 0)
                    {
                        this.FHA_CAMBIO_SAT_69 = _ValidSummary.Rows[0]["FHA_CAMBIO_SAT69"].ToString();
                        this.FHA_CAMBIO_DOC_69 = _ValidSummary.Rows[0]["FHA_CAMBIO_DOC69"].ToString();
                        this.FHA_CAMBIO_SAT_69B = _ValidSummary.Rows[0]["FHA_CAMBIO_SAT69B"].ToString();
                        this.FHA_CAMBIO_DOC_69B = _ValidSummary.Rows[0]["FHA_CAMBIO_DOC69B"].ToString();
                    }
                }


                //Consulta tabla local
                DataLayer.Download.CLS_DownloadDAL _Valid = new DataLayer.Download.CLS_DownloadDAL();
                // Stored in a field because CloseBitacora later turns these local rows into log
                // details.
                this.D_VALID69 = _Valid.GetResultImport();

                //Unir tablas
                this.D_RESULTIMPORT = CreateTable();
                DataRow _row;

                // A null remote result table throws here, and the step reports false with its
                // message.
                foreach (DataRow _dr in _ValidResult.Rows)
                {
                    // Articulo is matched exactly, so an Articulo of "69" does not match "69B"
                    // rows. Tipo uses LIKE with '%' on both sides. Only the first match is used
                    // below.
                    DataRow[] _R = D_VALID69.Select("Articulo = '" + _dr["Articulo"].ToString() + "' AND Tipo LIKE '%" + _dr["Tipo"].ToString() + "%'");

                    // Remote rows with no local match are left out of the result table.
                    if (_R != null && _R.Length > 0)
                    {
                        _row = D_RESULTIMPORT.NewRow();
                        // Values are assigned as text to the int columns from CreateTable, and the
                        // DataTable converts them; "120" becomes 120.
                        _row["Articulo"] = _dr["Articulo"].ToString();
                        _row["Tipo"] = _dr["Tipo"].ToString();
                        _row["TOT_Borrados"] = _dr["TOT_Borrados"].ToString();
                        _row["TOT_Publicos"] = _dr["TOT_Publicos"].ToString();
                        _row["GranTotal"] = _dr["GranTotal"].ToString();

                        if (_R.Length > 0)
                        {
                            // The local GranTotal goes into GranTotalLocal, so each row holds the
                            // remote and local totals side by side.
                            _row["TOT_Descargados"] = _R[0]["TOT_Descargados"].ToString();
                            _row["TOT_Eliminados"] = _R[0]["TOT_Eliminados"].ToString();
                            _row["GranTotalLocal"] = _R[0]["GranTotal"].ToString();
                        }
                        else
                        {
                            _row["TOT_Descargados"] = 0;
                            _row["TOT_Eliminados"] = 0;
                            _row["GranTotalLocal"] = 0;
                        }

                        D_RESULTIMPORT.Rows.Add(_row);
                    }
                }

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("No es posible acceder al resultado de la importación con CVS!. {0}", ex.Message));
            }
        }
        /// <summary>
        /// Compares the remote summary with the log entry named by GetIdLastBitacora; it runs at
        /// the end of a successful Download and alone through StartForm.
        /// </summary>
        public void GetLastResultVs()
        {

            try
            {
                DescripcionPaso = "Obteniendo resultado del webservice...";
                // Step 15.0 follows the mail step 14.0 set by SendMail.
                NumeroPaso = "15.0";
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "STEP", MssgDet = "Obteniendo resultado del webservice.", MssgGral = "Cargando..." });

                ValidateRFCNASA.ValidacionWebService _ws = new ValidateRFCNASA.ValidacionWebService();
                _ws.Timeout = -1;

                DataTable _ValidResult = _ws.GetSummaryDownload();
                DataTable _ValidSummary = _ws.GetDownloadSummaryHeader();

                CLS_BitacoraControl_LN_BAL _bal = new CLS_BitacoraControl_LN_BAL();
                int _lastIB = _bal.GetIdLastBitacora();
                CLS_BitacoraControl_LN_Info _beLocal = _bal.GetEntityObject(_lastIB);
                BuildTableVsResult(_ValidSummary, _ValidResult, _beLocal);
                // A failed comparison is reported to the host but neither adds to ErrorList nor
                // stops the run.
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLOSESLEEP" });
            }
            catch (Exception ex)
            {
                // On failure the ERROR event is fired directly: ErrorList and HasError stay
                // unchanged and the Server0 client is not disconnected.
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CLOSESLEEP" });
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("No fue posible obtener el resultado del webservice. {0}.", ex.Message) });
            }
        }

        /// <summary>
        /// Builds six rows of Concepto, Actual, Anterior and Igual; any row with Igual false marks
        /// a difference. Exceptions are swallowed, so a failure sends neither result event.
        /// </summary>
        private void BuildTableVsResult(DataTable _ValidSummary, DataTable _ValidResult, CLS_BitacoraControl_LN_Info _beLocal)
        {
            try
            {

                DataRow _row;
                D_VS = new DataTable();
                this.D_VS.Columns.Add(new DataColumn() { ColumnName = "Concepto", DataType = typeof(string) });
                this.D_VS.Columns.Add(new DataColumn() { ColumnName = "Actual", DataType = typeof(string) });
                this.D_VS.Columns.Add(new DataColumn() { ColumnName = "Anterior", DataType = typeof(string) });
                this.D_VS.Columns.Add(new DataColumn() { ColumnName = "Igual", DataType = typeof(bool) });

                string _strMensaje = string.Empty;

                Boolean _bResult = false;

                // Only the first header row is used, and its 69 publication date is parsed as a
                // date.
                DateTime _dActual = Convert.ToDateTime(_ValidSummary.Rows[0]["FHA_CAMBIO_SAT69"]);

                // With no local log entry, the previous date is DateTime.MinValue.
                DateTime _dAnterior = _beLocal != null ? Convert.ToDateTime(_beLocal.FHA_FIN) : DateTime.MinValue;


                _row = D_VS.NewRow();
                _row["Concepto"] = "Fecha pub. 69";
                _row["Actual"] = _dActual;
                _row["Anterior"] = _dAnterior;
                _row["Igual"] = _dAnterior > _dActual;
                this.D_VS.Rows.Add(_row);


                // The warning is set when the remote 69 publication date is earlier than today.
                if (_dActual.Date < DateTime.Now.Date)
                {
                    _strMensaje = "NO SE HA ACTUALIZADO LA INFORMACIÓN EN EL WEBSERVICE!!";
                }

                _row = D_VS.NewRow();
                _row["Concepto"] = "Fecha doc. 69";
                _row["Actual"] = _ValidSummary.Rows[0]["FHA_CAMBIO_DOC69"].ToString();
                _row["Anterior"] = _beLocal != null ? _beLocal.FHA_CAMBIO_DOC_69.ToString() : string.Empty;
                // These rows compare text, so the same value written in two formats counts as
                // different.
                _row["Igual"] = _row["Actual"].ToString() == _row["Anterior"].ToString();
                this.D_VS.Rows.Add(_row);

                _row = D_VS.NewRow();
                _row["Concepto"] = "Fecha pub. 69-B";
                _row["Actual"] = _ValidSummary.Rows[0]["FHA_CAMBIO_SAT69B"].ToString();
                _row["Anterior"] = _beLocal != null ? _beLocal.FHA_CAMBIO_SAT_69B : string.Empty;
                _row["Igual"] = _row["Actual"].ToString() == _row["Anterior"].ToString();
                this.D_VS.Rows.Add(_row);

                _row = D_VS.NewRow();
                _row["Concepto"] = "Otros";
                _row["Actual"] = "N/A";
                _row["Anterior"] = "N/A";
                _row["Igual"] = _row["Actual"].ToString() == _row["Anterior"].ToString();
                // Both sides are "N/A", so this row always counts as equal and never adds a
                // difference.
                this.D_VS.Rows.Add(_row);

                _row = D_VS.NewRow();
                _row["Concepto"] = "Fecha doc. 69-B";
                _row["Actual"] = _ValidSummary.Rows[0]["FHA_CAMBIO_DOC69B"].ToString();
                _row["Anterior"] = _beLocal != null ? _beLocal.FHA_CAMBIO_DOC_69B : string.Empty;
                _row["Igual"] = _row["Actual"].ToString() == _row["Anterior"].ToString();
                this.D_VS.Rows.Add(_row);

                _row = D_VS.NewRow();
                _row["Concepto"] = "No. de Contribuyentes";
                // Sums the remote GranTotal cells as int: rows of 10, 20 and 5 give "35".
                // Field<int> throws if a cell is null, which the catch swallows.
                _row["Actual"] = _ValidResult.AsEnumerable().Sum(x => x.Field<int>("GranTotal")).ToString();
                // Without local details the previous side is "NA", which never equals a numeric
                // total, so that row reports a difference.
                _row["Anterior"] = _beLocal != null && _beLocal.Detalles != null && _beLocal.Detalles.Count > 0 ? _beLocal.Detalles.Sum(y => y.GranTotalLocal).ToString() : "NA";
                _row["Igual"] = _row["Actual"].ToString() == _row["Anterior"].ToString();
                this.D_VS.Rows.Add(_row);

                DataRow[] _dr = this.D_VS.Select("Igual=false");

                _bResult = _dr != null && _dr.Length > 0;

                // With differences, the text is appended to any stale-date warning already set;
                // without differences, "NO HAY DIFERENCIAS" replaces it.
                if (_bResult)
                    _strMensaje = _strMensaje += "HAY DIFERENCIAS EN LAS DESCARGAS!!";
                else
                    _strMensaje = "NO HAY DIFERENCIAS";

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "VSRESULTTABLE", TableValue = this.D_VS });
                // BoolValue is true when at least one row differs.
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "VSRESULT", MssgGral = _strMensaje, BoolValue = _bResult });
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Envia los resultados del proceso de descarga de información. Este proceso se ejecuta una vez que se ha terminado el proceso de descarga
        /// </summary>
        public virtual void SendLastResultDownload()
        {
            // Mails the result of the latest log entry; a table already loaded by ResultImport2 is
            // used instead of the fresh query, and row 0's Bit_Id picks the entry.
            try
            {
                CLS_BitacoraControl_LN_BAL _bal = new CLS_BitacoraControl_LN_BAL();
                DataTable _D = _bal.GetLastBitacora();
                int id;

                if (this.D_ULTIMABITACORA == null)
                    this.D_ULTIMABITACORA = _D;

                if (this.D_ULTIMABITACORA.Rows.Count > 0)
                {
                    id = Convert.ToInt32(this.D_ULTIMABITACORA.Rows[0]["Bit_Id"].ToString());

                    SendMail(id);
                }
            }
            catch (Exception ex)
            {
                // Errors are rethrown to the caller with their stack trace, unlike SendMail, which
                // only records them.
                throw;
            }
        }

        private void SendMail()
        {
            // Mails the log entry of the current run, using the id set by OpenBitacora.
            SendMail(BitacoraInfo.Id);

        }
        /// <summary>
        /// Every failure, including a missing log entry or incomplete client settings, is recorded
        /// through AddError and never thrown.
        /// </summary>
        private void SendMail(int IdBitacora)
        {

            try
            {
                DescripcionPaso = "Enviando correo electrónico...";
                NumeroPaso = "14.0";
                CLS_BitacoraControl_LN_BAL _bal = new CLS_BitacoraControl_LN_BAL();
                CLS_BitacoraControl_LN_Info bit = _bal.GetEntityObject(IdBitacora);
                if (bit == null)
                    throw new Exception("No fue posible localizar la informacion en el WebService");

                ValidateRFCNASA.ValidacionWebService _ws = new ValidateRFCNASA.ValidacionWebService();
                _ws.Timeout = -1;
                DataTable _summary = _ws.GetSummaryDownload();
                if (_summary == null)
                    throw new Exception("No fue posible localizar la informacion en el WebService");

                LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_EstuderConfigurationInfo _cln = new CoreFoundation.Estuder.BusinessLayer.CLS_ClientConfiguration().GetConfig();
                if (_cln == null)
                    throw new Exception("No hay informacion relacionada a la configuracion del cliente");
                if (_cln.AdministratorEmail == null)
                    throw new Exception("No hay información en el campo de contacto con el usuario administrador.");
                // SmtpLogin must be non-empty because it serves as login, sender address and part
                // of the subject.
                if (_cln.SmtpLogin == null || _cln.SmtpLogin == "" || _cln.SmtpLogin == string.Empty)
                    throw new Exception("No hay información en el campo de email emisor que notifica al correo de administración.");

                System.Text.StringBuilder _html = new System.Text.StringBuilder();

                // One HTML table row is written per log detail, with the remote and local totals
                // and their difference.
                if (bit.Detalles != null)
                {
                    if (bit.Detalles.Count > 0)
                    {
                        foreach (CLS_BitacoraControl_LNDET_Info _bit in bit.Detalles)
                        {
                            DataRow[] _dtb = new DataRow[0];
                            int count = 0;
                            int total = 0;
                            if (_summary != null)
                            {
                                if (_summary.Rows.Count > 0)
                                {
                                    // Remote rows are matched on exact Articulo and Tipo text.
                                    _dtb = _summary.Select("Articulo='" + _bit.ArticuloLocal + "' AND Tipo='" + _bit.TipoLocal + "'");
                                    count = _dtb.Length;
                                }
                            }
                            if (count > 0)
                            {
                                int totalBorrados = string.IsNullOrEmpty(_dtb[0]["TOT_Borrados"].ToString()) ? 0 : Convert.ToInt32(_dtb[0]["TOT_Borrados"].ToString());
                                int totalPublicos = string.IsNullOrEmpty(_dtb[0]["TOT_Publicos"].ToString()) ? 0 : Convert.ToInt32(_dtb[0]["TOT_Publicos"].ToString());
                                // An empty remote GranTotal cell counts as 0.
                                total = string.IsNullOrEmpty(_dtb[0]["GranTotal"].ToString()) ? 0 : Convert.ToInt32(_dtb[0]["GranTotal"].ToString());
                            }
                            // Remote 120 and local 118 give "DIFERENCIA: 2."; equal totals give
                            // "0". With no remote match, total stays 0 and the difference is minus
                            // the local total.
                            int diferencia = total - _bit.GranTotalLocal;
                            _html.AppendFormat("<tr>{0}", Environment.NewLine);
                            _html.AppendFormat("<td>{0}</td>{1}", _bit.ArticuloLocal, Environment.NewLine);
                            _html.AppendFormat("<td>{0}</td>{1}", _bit.TipoLocal, Environment.NewLine);
                            _html.AppendFormat("<td align=\"right\">{0}</td>{1}", total, Environment.NewLine);
                            _html.AppendFormat("<td align=\"right\">{0}</td>{1}", _bit.GranTotalLocal, Environment.NewLine);
                            _html.AppendFormat("<td align=\"right\">{0}</td>{1}", diferencia != 0 ? "DIFERENCIA: " + diferencia.ToString() + "." : diferencia.ToString(), Environment.NewLine);
                            _html.AppendFormat("</tr>{0}", Environment.NewLine);
                        }
                    }
                }
                string mensaje = "LORVAVEX.LN ";
                string idBitacora="";
                // A log message other than the exact success text is shown as "ERROR: <message>.".
                if (bit.Mensaje == "SIN ERRORES EN EL PROCESO")
                {
                    idBitacora = bit.Mensaje;
                }
                else
                {
                    idBitacora = "ERROR: " + bit.Mensaje + ".";
                }
                
                // Each #...# placeholder in the template is replaced with text; a placeholder
                // missing from the template is simply not filled.
                String _strBody = MailTemplate.GetHtmlBody();
                    _strBody = _strBody.Replace("#msg#", _html.ToString());
                    _strBody = _strBody.Replace("#cliente#", _cln.ClientName);
                    _strBody = _strBody.Replace("#no_bitacora#", bit.Id.ToString());
                    _strBody = _strBody.Replace("#usuario#", LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales);
                    _strBody = _strBody.Replace("#fecha_fin#", bit.FHA_FIN.ToString());
                    _strBody = _strBody.Replace("#doc69#", bit.FHA_CAMBIO_SAT_69.ToString());
                    _strBody = _strBody.Replace("#doc69B#", bit.FHA_CAMBIO_SAT_69B.ToString());
                    _strBody = _strBody.Replace("#Estatus#", idBitacora);

                   
                    var address = new List<string>();
                    address.Add(_cln.AdministratorEmail);

                    // The mail goes only to the administrator address, sent from the SmtpLogin
                    // account.
                    LORVAVEX.EVRERA.BusinessLayer.CLS_Email.SendEmailMessage(_cln.SmtpServer, _cln.SmtpPort, _cln.SmtpLogin, _cln.SmtpPass, _cln.SmtpLogin, "Notificación de Listas Negras " + _cln.SmtpLogin + ".", address, mensaje, _strBody);
                    // The sent flag is set and saved only after SendEmailMessage returns without
                    // throwing.
                    bit.CorreoEnviado = true;
                    _bal.UpdateEnvioCorreo(bit);
                  }
                
            
            catch (Exception ex)
            {
                AddError(string.Format("Error al enviar correo electrónico: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Column names match those GetResultImport fills and DiferenciasDescarga sums; the six
        /// count columns are int.
        /// </summary>
        private DataTable CreateTable()
        {
            DataTable dtDataTable = new DataTable();
            DataColumn Articulo =
               dtDataTable.Columns.Add("Articulo", typeof(string));
            DataColumn Tipo =
                dtDataTable.Columns.Add("Tipo", typeof(string));
            DataColumn TOT_Borrados =
                dtDataTable.Columns.Add("TOT_Borrados", typeof(int));
            dtDataTable.Columns.Add("TOT_Publicos", typeof(int));
            dtDataTable.Columns.Add("GranTotal", typeof(int));
            dtDataTable.Columns.Add("TOT_Descargados", typeof(int));
            dtDataTable.Columns.Add("TOT_Eliminados", typeof(int));
            dtDataTable.Columns.Add("GranTotalLocal", typeof(int));

            return dtDataTable;
        }

        /// <summary>
        /// Evento que se genera cada vez que se realiza un proceso
        /// </summary>
        public event Callback OnCallback
        {
            // Handlers are combined into _Callback, so every subscriber receives each forwarded
            // event in order of subscription.
            add { this._Callback = (Callback)Delegate.Combine(this._Callback, value); }
            remove { this._Callback = (Callback)Delegate.Remove(this._Callback, value); }
        }

        /// <summary>
        /// Callback procedure: example update process info.
        /// </summary>
        private void callback_CallBack(object sender, CLS_BackgroundResponse e)
        {
            //Add your others actions with response value
            switch (e.Response.StepCustom)
            {
                // SLEEP events are never forwarded.
                case "SLEEP":
                    break;
                default:
                    // Events are forwarded only with FORM set; without it they reach no
                    // subscriber, and the run reports only through strResult and the log.
                    if (LorvavexProcess != null)
                    {
                        if (LorvavexProcess.FORM)
                        {
                            this._Callback(this, e.Response);
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Event generated when client server0 request was executed
        /// </summary>
        private void S0Client_OnTryConnect(CLS_ServerZeroClient.ConnectionStatus _ConnectionStatus)
        {
            if (!_ConnectionStatus.IsConnected)
            {
                this.AddError("El Server0 no responde!.");
                this.StopByError();
            }
        }

        /// <summary>
        /// Event generated when client server0 request was executed
        /// </summary>
        private void S0Client_OnResquest(CLS_ServerZeroClient _ServerZeroClient, CLS_ServerZeroClient.Request _Request)
        {
            // Replies to each Server0 request with the request's id. Step reports the current
            // step, such as "4.0 - Comparando estructura del libro 1 de layout..."; the other
            // known types get fixed texts. Exceptions are swallowed and no reply is sent.
            try
            {
                //Se crea respuesta para server0 a la solicitud
                CLS_ServerZeroClient.Response _response = new CLS_ServerZeroClient.Response(_Request.Id);

                //Se obtiene tipo de solicitud para verificar que respuesta se rendirá
                switch (_Request.ResquestType)
                {
                    //solicitud para conocer el paso del proceso
                    case CLS_ServerZeroClient.eRequestType.Step:

                        _response.OK = true;
                        _response.Description = NumeroPaso + " - " + DescripcionPaso;
                        break;
                    //solicitud para cancelar el proceso
                    case CLS_ServerZeroClient.eRequestType.DETENER_PROCESO:

                        _response.OK = true;
                        _response.Description = "Detenido";
                        break;
                    //solicitud para conocer el nombre del proceso
                    case CLS_ServerZeroClient.eRequestType.Name:
                        _response.OK = true;
                        _response.Description = "Descarga y valida Listas Negras";
                        break;
                    //solicitud para conocer el estado del proceso
                    case CLS_ServerZeroClient.eRequestType.ESTATUS:
                        _response.OK = true;
                        _response.Description = "En ejecución";
                        break;
                }

                //Se envia respuesta la servidor Server0
                _ServerZeroClient.SendResponse(_response);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Inicia la descarga de los archivos de las Listas Negras LORVAVEX.LN
        /// </summary>
        private void StartProcess()
        {
            // Thread entry used by Start when FORM is set.
            this.Download();
        }

        private void StartProcess2()
        {
            // Thread entry used by StartForm.
            this.GetLastResultVs();
        }

        /// <summary>
        /// Reads the last download date and three document dates and fires each as its own event in
        /// a fixed order; a failure is recorded but does not stop the run.
        /// </summary>
        public virtual void UltimaFechaDescarga()
        {
            try
            {
                string ufBitacora = string.Empty;
                string ufDoc69B = string.Empty;
                string ufSat69 = string.Empty;
                string ufSat69B = string.Empty;

                DataLayer.CLS_BitacoraControl_LN_DAL _LAST = new DataLayer.CLS_BitacoraControl_LN_DAL();
                DataLayer.Download.CLS_DownloadDAL _LASTSAT = new DataLayer.Download.CLS_DownloadDAL();
                ufBitacora = _LAST.UltimaFechaDescarga();
                ufSat69 = _LASTSAT.UltimaFechaDocSAT69();
                ufDoc69B = _LASTSAT.UltimaFechaDoc69B();
                ufSat69B = _LASTSAT.UltimaFechaDocSAT69B();

                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "UltimaFechaDescarga", StrValue = ufBitacora });
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "UltimaFechaDoc69B", StrValue = ufDoc69B });
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "UltimaFechaSAT69", StrValue = ufSat69 });
                callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "UltimaFechaSAT69B", StrValue = ufSat69B });
            }
            catch (Exception ex)
            {
                AddError(string.Format("No se pudo obtener la ultima descarga!. {0}.", ex.Message));
            }
        }

        /// <summary>
        /// Recupera los resultados de la ultima importación a partir del No. de Control
        /// </summary>
        public void ResultImport2(ref bool _result, string NoControl)
        {
            try
            {
                //Consulta tabla bd
                DataLayer.CLS_BitacoraControl_LN_DAL _bitacora = new DataLayer.CLS_BitacoraControl_LN_DAL();
                // Loads the previous-versus-current log rows for the given control number into
                // D_ULTIMABITACORA, which DiferenciasDescarga and SendLastResultDownload read
                // later.
                this.D_ULTIMABITACORA = _bitacora.GetPreviousVSCURRENTBitacora(NoControl);

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("No es posible acceder a los resultados de la proceso histórico!. {0}", ex.Message));
            }
        }

        /// <summary>
        /// Fires two absolute differences. With remote and local sums of 500 and 480, GRANACTUAL is
        /// 20; with previous-log sums of 310 for GranTotal and 300 for BDET_Descargados,
        /// GRANANTERIOR is 10. A missing or empty table leaves its value 0.
        /// </summary>
        public void DiferenciasDescarga()
        {
            int _new = 0;
            int _old = 0;

            int granTotal = 0, granTotalLocal = 0;
            int granTotalAnterior = 0;

            object totalDescargados, totalEliminados, result, resultLocal;

            if (this.D_RESULTIMPORT != null)
            {
                if (this.D_RESULTIMPORT.Rows.Count > 0)
                {
                    //Obtiene totales de los nuevos descargados!
                    result = this.D_RESULTIMPORT.Compute("SUM(GranTotal)", string.Empty);
                    // Compute returns DBNull when the column has no non-null values, so the total
                    // stays 0 in that case.
                    if (result != null && result != System.DBNull.Value)
                    {
                        granTotal = Convert.ToInt32(result);
                    }

                    totalEliminados = this.D_RESULTIMPORT.Compute("SUM(GranTotalLocal)", string.Empty);
                    if (totalEliminados != null && totalEliminados != System.DBNull.Value)
                    {
                        granTotalLocal = Convert.ToInt32(totalEliminados);
                    }

                    _new = granTotal - granTotalLocal;
                    // The sign is dropped, so 480 against 500 and 500 against 480 both give 20.
                    if (_new < 0)
                        _new = _new * -1;
                }
            }

            if (this.D_ULTIMABITACORA != null && this.D_ULTIMABITACORA.Rows.Count > 0)
            {
                //Obtiene totales de la última descarga no vigentes!
                totalDescargados = this.D_ULTIMABITACORA.Compute("SUM(BDET_Descargados)", string.Empty);
                if (totalDescargados != null && totalDescargados != System.DBNull.Value)
                {
                    granTotalLocal = Convert.ToInt32(totalDescargados);
                }

                resultLocal = this.D_ULTIMABITACORA.Compute("SUM(GranTotal)", string.Empty);
                if (resultLocal != null && resultLocal != System.DBNull.Value)
                {
                    granTotalAnterior = Convert.ToInt32(resultLocal);
                }

                _old = granTotalAnterior - granTotalLocal;
                if (_old < 0)
                    _old = _old * -1;
            }


            callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GRANACTUAL", IntValue = _new });
            callback.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "GRANANTERIOR", IntValue = _old });
        }

        /// <summary>
        /// Valida los libros del layout del csv contra los libros de la tabla de la Bd
        /// </summary>
        public virtual void ValidateBookArticulos69And69B(string _TableName, ref bool _result)
        {
            // Uses the global connection string as it stands, without the project swap that
            // ValidateBookLN does.
            try
            {
                string ConnectioString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                Funciones.Funciones _Libreria = new Funciones.Funciones();

                // A name other than the two article names runs no check and still reports true.
                if (_TableName == "Articulo69")
                {
                    CLS_Articulo69BAL _DALDownload = new CLS_Articulo69BAL { CHK = false };
                    _Libreria.VerificarCamposLN(_DALDownload.GetBookStructure("Articulo69"), "Articulo69", ConnectioString);
                }
                else if (_TableName == "Articulo69B")
                {
                    CLS_Articulo69B_BAL _DALDownload = new CLS_Articulo69B_BAL { CHK = false };
                    _Libreria.VerificarCamposLN(_DALDownload.GetBookStructure("Articulo69"), "Articulo69", ConnectioString);
                }

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("Error: {0}!.", ex.Message));
            }
        }

        /// <summary>
        /// Valida los stored procedures de la tabla del articulo indicado
        /// </summary>
        public virtual void ValidateStoreProcedure(string _TableName, ref bool _result)
        {
            // As in the book check, a name other than the two article names verifies nothing and
            // reports true; any failure is recorded as "Error: <message>!.".
            try
            {
                if (_TableName == "Articulo69")
                {
                    CLS_Articulo69BAL _DALDownload = new CLS_Articulo69BAL();
                    _DALDownload.VerifyDefaultProceduresA69(false);
                }
                else if (_TableName == "Articulo69B")
                {
                    CLS_Articulo69B_BAL _DALDownload = new CLS_Articulo69B_BAL();
                    _DALDownload.VerifyDefaultProceduresA69B(false);
                }

                _result = true;
            }
            catch (Exception ex)
            {
                _result = false;
                AddError(string.Format("Error: {0}!.", ex.Message));
            }
        }

        #endregion
    }
}
