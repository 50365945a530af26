/*
 * Turns a user's date-range request for CFDI metadata into stored SAT requests. It asks the SAT
 * web service how many CFDIs match, downloads and unzips the metadata package (or, in demo mode,
 * one listed in a downloaded configuration file), and loads its tilde-separated text files into a
 * DataTable for import. Per-day counts are saved and the period is cut into ranges under the
 * per-request limit. GetTotalCFDIs fills the shared request and verification fields that
 * DownloadPackage reads, and DownloadConfig sets the Directorio the demo path reads. Progress goes
 * out as callback events and to a daily log whose last feedback line answers feedback requests.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.IO.IsolatedStorage;
using System.Net;
using System.Net.NetworkInformation;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text.RegularExpressions;
using System.Threading;
using System.Xml.Linq;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.PROC.SATWS.Process.Libreria;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.EntityObjects;
using DataLayer = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Clase para realizar la solicitud de los metadatos de los XMLs
    /// </summary>
    public class CLS_EnvioSolicitudUsuario
    {
        #region Variables Globales

        /// <summary>
        /// Once the SAT total reaches this value, SendSolicitud splits the period with
        /// GenerarRangosFechas, which also closes each range when its running count reaches it;
        /// below it one range covers the whole request. Example: 250,000 CFDIs are split, 199,999
        /// are not.
        /// </summary>
        private static readonly int _LimiteCFDIsSAT = 200000; // Al SAT se podran solicitar hasta 200,000 CFDIs.
        /// <summary>
        /// A total at or above this value makes both the real and the demo flow throw before any
        /// metadata is loaded or saved; GetTotalCFDIs also quotes it when the SAT status contains
        /// 5003.
        /// </summary>
        private static readonly int _LimiteCFDIsMetadatos = 1000000; // A los servicios de solicitudes solamente daran respuesta hasta 1,000,000 de registros.
        /// <summary>
        /// Source that DownloadConfig fetches FilesDemos.txt from when the local copy is missing or
        /// was not created today.
        /// </summary>
        private static readonly string _DefaultUrlConfig = "http://localhost/Downloads/AuditanetDemo/ConfigDemos/FilesDemos.txt";

        /// <summary>
        /// One date window for a SAT request. GenerarRangosFechas adds each instance to its result
        /// list as soon as it is created and then keeps updating its Final and TotalComprobantes
        /// through the same reference; IsValidDate also moves Final back in place.
        /// </summary>
        public class Rango
        {
            public int Id { get; set; }
            public DateTime Inicial { get; set; }
            public DateTime Final { get; set; }
            public int TotalComprobantes { get; set; }

            public Rango()
            {
            }
        }

        /// <summary>
        /// Set by GetTotalCFDIs from the SAT verification and read by SendSolicitud when it calls
        /// DownloadPackage, so GetTotalCFDIs must run first; its package list decides what is
        /// downloaded.
        /// </summary>
        private CLS_VerificacionInfo _VerificacionInfo;
        /// <summary>
        /// SAT request built and sent in GetTotalCFDIs; passed by reference so the send, verify and
        /// download calls can update it in place.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo _SATWSSolicitudInfo;
        private CLS_BackgroundCallBack _CallBack;
        /// <summary>
        /// Company whose RFC fills every request; loaded by the connection-string constructor, both
        /// send flows and the four-argument IsValidDate, and read by GetTotalCFDIs,
        /// GetSolicitudesSAT, GenerarRangosFechas and the range-based IsValidDate.
        /// </summary>
        private CLS_CompaniaInfo _CompaniaInfo;
        /// <summary>
        /// Client for the demo downloads; DownloadFile and DownloadConfig lock on it, so through
        /// one instance the two never download at the same time.
        /// </summary>
        private WebClient _WebCliente;
        /// <summary>
        /// Position of ":\" in the configured download path, written by DownloadConfig and
        /// LoadFileConfig to decide whether that path is absolute.
        /// </summary>
        private int index;

        /// <summary>
        /// The ConnectionString property reads and writes the connection string on this object;
        /// nothing else in this class reads it.
        /// </summary>
        private DataLayer.CLS_SolicitudUsuario_DAL RequestUserDAL = new DataLayer.CLS_SolicitudUsuario_DAL();
        /// <summary>
        /// Read by BuildSolicitudSAT for the auto-import flags copied onto each generated request.
        /// </summary>
        private CLS_GeneralConfig_BAL GralConfigBAL = new CLS_GeneralConfig_BAL();
        /// <summary>
        /// Builds and sends the XML query that ExistRequestOnServer uses to look for an existing
        /// request on the central server.
        /// </summary>
        private CLS_RequestService _RequestService = new CLS_RequestService();
        /// <summary>
        /// Saves the user's main request at the end of either flow unless generateSolicitudUsuario
        /// is true.
        /// </summary>
        private CLS_SolicitudUsuario_BAL _SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL();
        /// <summary>
        /// Saves each SAT request generated from the date ranges.
        /// </summary>
        private CLS_Solicitud_BAL _SolicituSAT = new CLS_Solicitud_BAL();
        private readonly string UserWS = "<WS_USER>";
        private readonly string PasswordWS = "<WS_PASSWORD>";
        /// <summary>
        /// Connection opened by ServerZeroConnect; it stays null until then, which
        /// ServerZeroDisconnect checks.
        /// </summary>
        private CLS_ServerZeroClient _SZClient = null;
        /// <summary>
        /// Last message logged with IsFeedBack set, trimmed; returned as the description of each
        /// FeedBack request, and null until the first such message.
        /// </summary>
        private string _ServerZeroFeedBack = null;
        /// <summary>
        /// Local demo folder computed by DownloadConfig; SendSolicitudDemo builds its download and
        /// extract paths from it, so it stays empty until DownloadConfig has run.
        /// </summary>
        private string Directorio = string.Empty;
        /// <summary>
        /// True only after the callback constructor; Callback_GralCallBack forwards events to the
        /// caller's handler only when it is set.
        /// </summary>
        private bool _ExecuteInForm = false;
        /// <summary>
        /// Taken from the general configuration in Start; when true, Start runs SendSolicitudDemo
        /// instead of SendSolicitud.
        /// </summary>
        private bool _IsDemo { get; set; }
        public string ServerZeroResult = null;

        /// <summary>
        /// Evento que actualiza la ventana que ejecuta el proceso
        /// </summary>
        private event GralCallBack _GralCallBack;
        /// <summary>
        /// Signature of the caller's progress handler; Callback_GralCallBack passes this object as
        /// sender and the inner response info as e.
        /// </summary>
        public delegate void GralCallBack(object sender, LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo e);
        #endregion

        #region Parametros Generales

        public string ConnectionString
        {
            get { return RequestUserDAL.ConnectionString; }
            set { RequestUserDAL.ConnectionString = value; }
        }

        /// <summary>
        /// Base folder for the daily log, for a relative download path and for the demo folder;
        /// when it is null, Log cannot build its path and falls back to console output.
        /// </summary>
        public string ExecutionPath { get; set; }
        /// <summary>
        /// When true, both flows skip saving the main user request and only save the generated SAT
        /// requests.
        /// </summary>
        public bool generateSolicitudUsuario { get; set; }
        #endregion

        #region Constructores

        /// <summary>
        /// Constructor
        /// </summary>
        public CLS_EnvioSolicitudUsuario()
        {
            // These credentials go with every request this client makes, including the demo
            // configuration and package downloads.
            _WebCliente = new WebClient();
            _WebCliente.Credentials = new NetworkCredential(UserWS, PasswordWS);
        }

        /// <summary>
        /// Constructor para ejecutar la descarga de paquetes mediante la clase BackgroundWorker
        /// </summary>
        /// <param name="callBack">{BackgroundCallBack} Callback del proceso en BackgroundWorker</param>
        /// <param name="gralCallBack">{GralCallBack} Funcion de llamada que ejecutara el proceso </param>
        public CLS_EnvioSolicitudUsuario(CLS_BackgroundCallBack callBack, GralCallBack gralCallBack)
        {
            _CallBack = callBack;
            // Subscribing here routes every background event through Callback_GralCallBack, which
            // filters it before it reaches gralCallBack.
            _CallBack.GralCallBack += Callback_GralCallBack;
            _ExecuteInForm = true;
            _GralCallBack = gralCallBack;
            _WebCliente = new WebClient();
            _WebCliente.Credentials = new NetworkCredential(UserWS, PasswordWS);
        }

        /// <summary>
        /// Loads only the company for the given connection string; it creates no web client and no
        /// callback.
        /// </summary>
        public CLS_EnvioSolicitudUsuario(string ConnectionString)
        {
            CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
            CompaniaBAL.ConnectionString = ConnectionString;
            _CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
        }
        #endregion

        #region Metodos Basicos
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            // StepCustom is the command name fired by the flows, such as SHOW_LOADING, ERROR,
            // SEND_COMPLETED or HIDE_LOADING.
            string CommandCustom = e.Response.StepCustom;

            switch (CommandCustom)
            {
                case "CONTROLARDESDEAQUI":
                    // Aqui se controlara el proceso desde el frame que invoca.
                    break;

                default:
                    // Events reach the caller only when this object was built with the callback
                    // constructor; a callback created inside Start leaves _ExecuteInForm false, so
                    // its events stop here.
                    if (_CallBack != null && _ExecuteInForm)
                    {
                        _GralCallBack(this, e.Response);
                    }
                    break;
            }
        }

        public void ServerZeroConnect(string Id)
        {
            try
            {
                // Identifies this process to the server; a blank or whitespace Id falls back to
                // the fixed identifier below.
                CLS_ServerZeroClient.Client_Info client_info = new CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Envio Solicitudes de Usuario",
                    Description = "Proceso para solicitudes de usuario.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = false,
                };

                _SZClient = new CLS_ServerZeroClient(client_info);

                // Requests from the server are answered by SZCliente_OnResquest, which reports the
                // latest feedback message.
                _SZClient.OnResquest += SZCliente_OnResquest;

                // Host and port come from the application settings; a failure to connect is only
                // logged, so the caller carries on without the server link.
                _SZClient.Connect(Properties.Settings.Default.ServerZeroHostName, Properties.Settings.Default.ServerZeroPort, 1000);
            }
            catch (Exception ex)
            {
                // Logged with IsFeedBack false so the error does not replace the feedback message
                // served to the server.
                Log("ServerZeroConnect: " + ex.Message, false);
            }
        }

        public void ServerZeroDisconnect()
        {
            // Errors on disconnect are swallowed; calling this before ServerZeroConnect does
            // nothing because the client is still null.
            try
            {
                if (_SZClient != null)
                {
                    _SZClient.Disconnect();
                }
            }
            catch
            {
            }
        }

        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                // Reuses the request's Id; for any request type other than FeedBack the response
                // is sent with its default OK and Description values.
                CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(e.Id);

                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.FeedBack:
                        {
                            response.OK = true;
                            // The latest feedback log message, which is null if nothing has been
                            // logged with IsFeedBack true yet.
                            response.Description = _ServerZeroFeedBack;
                        }
                        break;
                }

                sender.SendResponse(response);
            }
            catch (Exception ex)
            {
                Log("SZCliente_OnResquest: " + ex.Message, false);
            }
        }

        #endregion Metodos Basicos

        #region Métodos Generales

        /// <summary>
        /// Proceso de solicitud de metadatos
        /// </summary>
        /// <param name="Solicitud">{CLS_SolicitudUsuario_Info} Solicitud del usuario.</param>
        public void Start(CLS_SolicitudUsuario_Info Solicitud)
        {
            try
            {
                // The configuration must exist with a positive Id; its EsDemo flag picks the real
                // or demo flow.
                CLS_GeneralConfig_BAL GeneralBAL = new CLS_GeneralConfig_BAL();
                CLS_GeneralConfig_Info GeneralInfo = GeneralBAL.GetGeneralConfigInfo();

                //Se obtiene la configuracion general
                if (GeneralInfo == null || GeneralInfo.Id <= 0)
                {
                    throw new Exception("No se cargo la configuración general");
                }

                // Stored before either branch so the choice between the real and the demo flow is
                // made once per call.
                _IsDemo = GeneralInfo.EsDemo;

                // With a callback given to the constructor, the chosen flow is wrapped in a new
                // thread and handed to RunMethod; the flows catch their own errors and report them
                // as ERROR events, not as exceptions to this caller.
                if (_CallBack != null)
                {
                    if (!_IsDemo)
                    {
                        _CallBack.RunMethod(new Thread(() =>
                        {
                            SendSolicitud(Solicitud);
                        }));
                    }
                    else
                    {
                        _CallBack.RunMethod(new Thread(() =>
                        {
                            SendSolicitudDemo(Solicitud);
                        }));
                    }
                }
                else
                {
                    // Without one, a local callback is created and the flow runs on the calling
                    // thread, since both flows refuse to run without a callback.
                    _CallBack = new CLS_BackgroundCallBack();
                    _CallBack.GralCallBack += Callback_GralCallBack;

                    if (!_IsDemo)
                    {
                        SendSolicitud(Solicitud);
                    }
                    else
                    {
                        // A fresh client is created before the demo download; it carries none of
                        // the credentials the constructors set, and it gives an object built with
                        // the connection-string constructor a client to download and lock with.
                        _WebCliente = new WebClient();
                        SendSolicitudDemo(Solicitud);
                    }
                }
            }
            catch (Exception ex)
            {
                // Both flows catch and report their own errors, so what reaches here comes from
                // loading the configuration or handing over the flow.
                throw new Exception("Start: " + ex.Message);
            }
        }

        /// <summary>
        /// Inicia el proceso para solicitar metadatos.
        /// </summary>
        /// <param name="SolicitudInfo">{CLS_SolicitudInfo_Info} Objeto con la informacion de la solicitud del cliente que contiene lo necesario para hacer el llamado al SAT.</param>
        private void SendSolicitud(CLS_SolicitudUsuario_Info SolicitudInfo)
        {
            try
            {
                // The callback carries every progress event below, including those in catch and
                // finally, so it must exist before anything else runs.
                if (_CallBack == null)
                {
                    throw new Exception("Callback no inicializado.");
                }

                Log("==============================[ ENVIO SOLICITUD INICIADO ]==============================", false);

                Log("Preparando Solicitud...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgGral = "Espere un momento", MssgDet = "Preparando Solicitud..." });

                //Validando Información de la Solicitud
                ObjectIsValid(SolicitudInfo);

                //Obteniendo Información de la empresa seleccionada.
                Log("Obteniendo Compania...");
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                _CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                //Descargando metadatos.
                Log("Descargando Metadatos...");
                // Next, GetTotalCFDIs sends and verifies the SAT request, filling
                // _SATWSSolicitudInfo and _VerificacionInfo, which the DownloadPackage call below
                // reads.
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Descargando Metadatos..." });

                //Se obtiene el total de comprobantes a solicitar.
                SolicitudInfo.TotalComprobantes = GetTotalCFDIs(SolicitudInfo);

                //No se puede traer mas de un millon registros de metadatos por cada rango de fecha.
                if (SolicitudInfo.TotalComprobantes >= _LimiteCFDIsMetadatos)
                {
                    throw new Exception(string.Format("La solicitud supera el limite de [{0}] comprobantes.", _LimiteCFDIsMetadatos));
                }

                // A -1 total from GetTotalCFDIs, meaning no verification came back, passes the
                // limit check and then fails inside DownloadPackage.
                List<Rango> rangoFechas = new List<Rango>();

                //Se descargan los metadatos
                string path = DownloadPackage(ref _SATWSSolicitudInfo, _VerificacionInfo);

                // DownloadPackage downloads only the first verified package and has already
                // extracted it; a null path means nothing came back.
                if (string.IsNullOrWhiteSpace(path))
                {
                    throw new Exception("No se puedo descargar metadatos");
                }

                // The zip is extracted into its own folder, so that folder holds the text files
                // LoadFiles reads.
                string directorio = Path.GetDirectoryName(path);

                //Se cargan los metadatos a un datatable como catálogo.
                DataTable LoadMetadataSAT = LoadFiles(directorio);

                //Se cargan los metadatos para su posterior procesamiento e importación.
                Log("Guardando Metadatos...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Guardando Metadatos..." });
                CLS_MetadatosSAT_BAL SAT_Metadatos = new CLS_MetadatosSAT_BAL();
                // The import runs before SaveCfdiDiario and before any request is saved, so a
                // later failure leaves the metadata imported with no requests saved.
                SAT_Metadatos.ImportMetadata(LoadMetadataSAT);

                //Se cargan un cfdi diario para verificación.
                SaveCfdiDiario(LoadMetadataSAT, SolicitudInfo);

                Log("Preparando Solicitudes SAT...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Obteniendo Solicitudes SAT..." });

                //Si el total de comprobantes es superior a 200,000 el sat no acepta la petición por lo que se tendran que partir en varios rangos de fecha.
                if (SolicitudInfo.TotalComprobantes >= _LimiteCFDIsSAT)
                {
                    //Obteniendo rango de fechas donde el Total de CFDIs<200,000 por fecha.
                    rangoFechas = GenerarRangosFechas(SolicitudInfo, LoadMetadataSAT);
                }
                else
                {
                    // A single range covers the whole request; its Id and TotalComprobantes keep
                    // their default of 0.
                    rangoFechas.Add(new Rango() { Inicial = SolicitudInfo.FechaInicial, Final = SolicitudInfo.FechaFinal });
                }

                //A partir de los rangos obtenidos se generan las solicitudes correspondientes.
                List<CLS_SolicitudInfo> solicitudesSAT = GetSolicitudesSAT(SolicitudInfo, rangoFechas);

                CLS_Solicitud_BAL SAT_Solicitud = new CLS_Solicitud_BAL();

                //Se guardan las solicitudes al SAT.
                if (solicitudesSAT != null && solicitudesSAT.Count > 0)
                {
                    Log("Guardando Solicitudes SAT...");
                    foreach (CLS_SolicitudInfo item in solicitudesSAT)
                    {
                        // Each range becomes one saved request, in the order the ranges were
                        // produced.
                        _SolicituSAT.Save(item);
                    }
                }

                //Se guarda la solicitud principal.
                Log("Guardando Solicitud...");
                if (!generateSolicitudUsuario)
                {
                    _SolicitudUsuario_BAL.Save(SolicitudInfo);
                }

                // Reached only when every step above succeeded; any error jumps to the catch,
                // which fires ERROR instead.
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SEND_COMPLETED", MssgGral = "Solicitud enviada correctamente." });

            }
            catch (Exception ex)
            {
                // Errors are reported through the callback and the log but not rethrown, so Start
                // and the background thread see the flow as finished.
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SendSolicitud: " + ex.Message });
                Log("La solicitud no fué enviada ocurrió el siguiente conflicto: " + ex.Message);
            }
            finally
            {
                // Runs after both success and failure so the loading indicator is hidden either
                // way.
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
                Log("==============================[ ENVIO SOLICITUD FINALIZADO ]==============================", false);
            }
        }

        /// <summary>
        /// Proceso para obtener solicitudes de demostración.
        /// </summary>
        /// <param name="SolicitudInfo">{CLS_SolicitudInfo_Info} Objeto con la informacion de la solicitud del cliente que contiene lo necesario para hacer el llamado al SAT.</param>
        private void SendSolicitudDemo(CLS_SolicitudUsuario_Info SolicitudInfo)
        {
            try
            {
                if (_CallBack == null)
                {
                    throw new Exception("Callback no inicializado.");
                }

                Log("==============================[ ENVIO SOLICITUD INICIADO ]==============================", false);

                Log("Preparando Solicitud...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgGral = "Espere un momento", MssgDet = "Preparando Solicitud..." });

                //Validando Información de la Solicitud
                ObjectIsValid(SolicitudInfo);

                //Obteniendo Información de la empresa seleccionada.
                Log("Obteniendo Compania...");
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                _CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                // Obteniendo metadatos para demostración.
                CLS_GeneralConfig_BAL GeneralBAL = new CLS_GeneralConfig_BAL();

                // Only a missing configuration is rejected here; Start has already checked its Id.
                CLS_GeneralConfig_Info GeneralInfo = GeneralBAL.GetGeneralConfigInfo();
                if (GeneralInfo == null)
                {
                    throw new Exception("No existe una configuración general");
                }

                //Obtenemos una configuración de demo que cumpla con el rango
                Log("Descargando Metadatos...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Descargando Metadatos..." });

                // Must run before the demo paths are built: it sets Directorio and makes sure
                // FilesDemos.txt exists, downloading it again when its creation date is not today.
                DownloadConfig();

                // Rows come from the pipe-separated configuration file; if it stayed open on every
                // attempt the table has no columns and the Select below fails.
                DataTable dtConfigDemo = LoadFileConfig();

                // Picks demo entries whose period covers the whole request and uses only the first
                // match. Example: an entry spanning a whole month serves a request for any days
                // inside it but not one that runs into the next month.
                DataRow[] drConfig = dtConfigDemo.Select(string.Format("FechaInicial<='{0}' AND FechaFinal >= '{1}'", SolicitudInfo.FechaInicial, SolicitudInfo.FechaFinal));

                if (drConfig == null || drConfig.Length == 0)
                {
                    throw new Exception("Configuración no disponible para demo.");
                }

                //Descargando demo
                string FolderDestiny = Path.Combine(Directorio, $"Metadatos\\{drConfig[0]["Solicitud"]}");

                // Both names come from the configuration file: the request folder must stay inside
                // Directorio and the zip inside that folder, so names with ".." or a rooted path
                // are refused before anything is downloaded.
                if (!EstaDentroDeCarpeta(Directorio, FolderDestiny) || !EstaDentroDeCarpeta(FolderDestiny, Path.Combine(FolderDestiny, drConfig[0]["ZipMetadatos"].ToString())))
                {
                    throw new Exception("Configuración de demo con ruta no válida.");
                }

                // Downloads over any existing copy, then extracts into the same folder, since
                // ExtractFiles strips the zip name from the zip path.
                DownloadFile(drConfig[0]["UrlMetadatos"].ToString(), FolderDestiny, drConfig[0]["ZipMetadatos"].ToString());
                ExtractFiles(Path.Combine(FolderDestiny, drConfig[0]["ZipMetadatos"].ToString()), drConfig[0]["ZipMetadatos"].ToString());

                //Total de Metadatos.
                SolicitudInfo.TotalComprobantes = Convert.ToInt32(drConfig[0]["TotalMetadatos"]);

                //No se puede traer mas de un millon registros de metadatos por cada rango de fecha.
                if (SolicitudInfo.TotalComprobantes >= _LimiteCFDIsMetadatos)
                {
                    throw new Exception(string.Format("La solicitud supera el limite de [{0}] comprobantes.", _LimiteCFDIsMetadatos));
                }

                List<Rango> rangoFechas = new List<Rango>();

                //Obtenidos la ruta para la demostración.
                string path = Path.Combine(Directorio, $"Metadatos\\{drConfig[0]["Solicitud"]}");

                if (string.IsNullOrWhiteSpace(path))
                {
                    throw new Exception("No se puedo descargar metadatos");
                }

                //Se cargan los metadatos a un datatable como catálogo.
                DataTable LoadMetadataSAT = LoadFiles(path);

                //Se cargan los metadatos para su posterior procesamiento e importación.
                Log("Guardando Metadatos...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Guardando Metadatos..." });
                CLS_MetadatosSAT_BAL SAT_Metadatos = new CLS_MetadatosSAT_BAL();
                SAT_Metadatos.ImportMetadata(LoadMetadataSAT);

                //Se cargan un cfdi diario para verificación.
                SaveCfdiDiario(LoadMetadataSAT, SolicitudInfo);

                // Unlike SendSolicitud, the demo always builds ranges from the daily counts, even
                // when the total is under the SAT limit.
                Log("Preparando Solicitudes SAT...");
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgDet = "Obteniendo Solicitudes SAT..." });

                //Si el total de comprobantes es superior a 200,000 el sat no acepta la petición por lo que se tendran que partir en varios rangos de fecha.
                rangoFechas = GenerarRangosFechas(SolicitudInfo, LoadMetadataSAT);

                //A partir de los rangos obtenidos se generan las solicitudes correspondientes.
                List<CLS_SolicitudInfo> solicitudesSAT = GetSolicitudesSAT(SolicitudInfo, rangoFechas);

                // One control entry per generated request, built from IdSolicitudUsuario before
                // the requests are saved.
                List<CLS_controlsolicitudInfo> bitacora = BuildControlSolicitudInfo(solicitudesSAT);

                CLS_Solicitud_BAL SAT_Solicitud = new CLS_Solicitud_BAL();

                //Se guardan las solicitudes al SAT.
                if (solicitudesSAT != null && solicitudesSAT.Count > 0)
                {
                    Log("Guardando Solicitudes SAT...");
                    foreach (CLS_SolicitudInfo item in solicitudesSAT)
                    {
                        // Demo requests point to the user request through Padre, which
                        // BuildSolicitudSAT leaves empty.
                        item.Padre = SolicitudInfo.IdInterno;
                        _SolicituSAT.Save(item);
                    }
                }

                CLS_controlsolicitudBAL ControlSolicitud = new CLS_controlsolicitudBAL();
                if (bitacora != null && bitacora.Count > 0)
                {
                    Log("Generando Bitacora");
                    foreach (CLS_controlsolicitudInfo item in bitacora)
                    {
                        // Control entries are saved after all SAT requests and before the main
                        // user request.
                        ControlSolicitud.Save(item);
                    }
                }

                //Se guarda la solicitud principal.
                Log("Guardando Solicitud...");
                if (!generateSolicitudUsuario)
                {
                    _SolicitudUsuario_BAL.Save(SolicitudInfo);
                }

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SEND_COMPLETED", MssgGral = "Solicitud enviada correctamente." });

            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SendSolicitudDemo: " + ex.Message });
                Log("La solicitud no fué enviada ocurrió el siguiente conflicto: " + ex.Message);
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
                Log("==============================[ ENVIO SOLICITUD FINALIZADO ]==============================", false);
            }
        }

        /// <summary>
        /// Valida que los parametros de la solicitud de usuario
        /// </summary>
        /// <param name="Solicitud">{CLS_SolicitudUsuario_Info} Informacion de la solicitud del usuario</param>
        public void ObjectIsValid(CLS_SolicitudUsuario_Info Solicitud)
        {

            // Checks run in order and the first failure throws; an equal start and end date
            // passes, and dates left at DateTime.MinValue count as missing.
            if (Solicitud == null)
            {
                throw new Exception("Solicitud invalida");
            }

            if (Solicitud.FechaInicial == DateTime.MinValue || Solicitud.FechaFinal == DateTime.MinValue)
            {
                throw new Exception("La fecha inicial o final no son validos");
            }

            if (Solicitud.FechaInicial > Solicitud.FechaFinal)
            {
                throw new Exception("La fecha inicial no puede ser mayor a la fecha final.");
            }

            // IdInterno becomes IdSolicitudUsuario on each generated SAT request, linking it back
            // to this user request.
            if (string.IsNullOrWhiteSpace(Solicitud.IdInterno))
            {
                throw new Exception("Solicitud sin IdInterno");
            }
        }

        /// <summary>
        /// Obtiene el total de CFDIs correspondientes a la solicitud del cliente.
        /// </summary>
        /// <param name="SolicitudInfo">{CLS_SolicitudUsuario_Info} Informacion de la solicitud del usuario.</param>
        /// <returns>{Int} Total de comprobantes.</returns>
        public int GetTotalCFDIs(CLS_SolicitudUsuario_Info SolicitudInfo)
        {
             
            try
            {
                // The company RFC is the requester and, depending on the type, the issuer or
                // receiver, so an incomplete company stops here.
                if (_CompaniaInfo == null || _CompaniaInfo.Id <= 0 || string.IsNullOrWhiteSpace(_CompaniaInfo.Rfc))
                {
                    throw new Exception("No se cargó correctamente los datos de la empresa.");
                }
                // Formatting with "s" and parsing back drops fractions of a second, so
                // 10:15:30.250 becomes 10:15:30; the end date is written back into the user
                // request, the start date only into the SAT request.
                SolicitudInfo.FechaFinal = Convert.ToDateTime(SolicitudInfo.FechaFinal.ToString("s"));
                // Emitidos makes the company RFC the issuer and Recibidos the receiver; any other
                // type leaves both empty.
                _SATWSSolicitudInfo = new CLS_SolicitudInfo()
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = Convert.ToDateTime(SolicitudInfo.FechaInicial.ToString("s")),
                    FechaFinal = Convert.ToDateTime(SolicitudInfo.FechaFinal.ToString("s")),
                    RFCSolicitante = _CompaniaInfo.Rfc,
                    RFCEmisor = SolicitudInfo.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? _CompaniaInfo.Rfc : "",
                    RFCReceptor = SolicitudInfo.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? _CompaniaInfo.Rfc : ""
                };
                // Sending fills the status code on the shared request, and verifying returns the
                // package list and count used by the rest of the flow.
                CLS_AnalisisMetadatos ClassExec = new CLS_AnalisisMetadatos();
                //Enviamos la solicitud al webservices del SAT.
                ClassExec.ExecEnviarSolicitud(ref _SATWSSolicitudInfo);

                //Verificamos si se excedio o no.
                if (_SATWSSolicitudInfo.CodEstatus.Contains("5003"))
                {
                    // A status code containing 5003 is treated as over the limit and stops the
                    // flow before verification.
                    throw new Exception(string.Format("La solicitud excede el limite de [{0}] comprobantes. Reduzca el rango de fechas.", _LimiteCFDIsMetadatos));
                }

                //Se procede a Verificar la Solicitud.
                _VerificacionInfo = ClassExec.ExecVerificarSolicitud(ref _SATWSSolicitudInfo);

                // The verification's NumeroCFDIs is cast to int; a null verification yields -1
                // instead of an exception.
                if (_VerificacionInfo != null)
                {
                    return (int)_VerificacionInfo.NumeroCFDIs;
                }
                else
                {
                    return -1;
                }
            }
            catch (Exception ex)
            {
                // Each error is rethrown with the method name prefixed, and SendSolicitud adds its
                // own name when reporting it.
                throw new Exception("GetTotalCFDIs: " + ex.Message);
            }
        }

        /// <summary>
        /// Se cargar los metadatos a un datatable en memoria
        /// </summary>
        /// <param name="PathFiles">{string} Path de los txt con metadatos</param>
        /// <returns></returns>
        private DataTable LoadFiles(string PathFiles)
        {
            try
            {
                DataTable dtCatalogo = null;
                // Only .txt files directly inside the folder are read, in the order
                // Directory.GetFiles returns them.
                string[] filePaths = Directory.GetFiles(PathFiles, "*.txt");

                foreach (string file in filePaths)
                {
                    // The first file supplies the table and later ones are merged in; with no
                    // primary key Merge appends their rows, so NUM_DOC restarts at 1 for each
                    // file. An empty folder returns null.
                    if (dtCatalogo == null)
                    {
                        dtCatalogo = LoadFile(file);
                    }
                    else
                    {
                        dtCatalogo.Merge(LoadFile(file));
                    }
                }
                return dtCatalogo;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadFiles: " + ex.Message);
            }
        }

        private DataTable LoadFile(string path)
        {
            // A new table is built per file with the catalogue columns: column 0 is NUM_DOC and
            // text field n goes to column n + 1.
            DataTable dtCatalago = new DataTable();

            if (dtCatalago.Columns.Count < 1)
            {
                CargarEstructuraTabla(dtCatalago);
            }

            // The pattern deletes any bare LF that is not preceded by a CR. This joins lines broken
            // inside a field before splitting on CRLF lines. Files with CRLF endings are rewritten
            // in place; files without any CRLF are read as they are.
            string contenido = File.ReadAllText(path);
            if (contenido.Contains("\r\n"))
            {
                File.WriteAllText(path, Regex.Replace(contenido, @"(?<!\r)\n", ""));
            }
            using (StreamReader file = new StreamReader(path))
            {
            DataRow rCatalogo;
            string row = string.Empty;
            string[] metadatos;

            // Numbers only accepted rows, starting at 1 in each file; skipped lines take no
            // number.
            int NUM_DOC = 1;
            //Se descarta encabezado.
            file.ReadLine();
            while ((row = file.ReadLine()) != null)
            {
                // Fields are separated by '~'; a line with eleven separators gives the twelve
                // fields required, while an extra trailing '~' gives thirteen and the line is
                // dropped.
                metadatos = row.Split('~');

                //Si no cumple la cantidad exacta de columnas no es valido
                if (metadatos.Length == 12)
                {
                    rCatalogo = dtCatalago.NewRow();

                    rCatalogo[0] = NUM_DOC++;

                    // Blank or whitespace-only fields are skipped, leaving that column as DBNull.
                    if (metadatos[0] != null && !string.IsNullOrEmpty(metadatos[0].ToString().Trim()))
                    {
                        rCatalogo[1] = metadatos[0].ToString();
                    }

                    if (metadatos[1] != null && !string.IsNullOrEmpty(metadatos[1].ToString().Trim()))
                    {
                        rCatalogo[2] = metadatos[1].ToString();
                    }

                    if (metadatos[2] != null && !string.IsNullOrEmpty(metadatos[2].ToString().Trim()))
                    {
                        rCatalogo[3] = metadatos[2].ToString();
                    }

                    if (metadatos[3] != null && !string.IsNullOrEmpty(metadatos[3].ToString().Trim()))
                    {
                        rCatalogo[4] = metadatos[3].ToString();
                    }

                    if (metadatos[4] != null && !string.IsNullOrEmpty(metadatos[4].ToString().Trim()))
                    {
                        rCatalogo[5] = metadatos[4].ToString();
                    }

                    if (metadatos[5] != null && !string.IsNullOrEmpty(metadatos[5].ToString().Trim()))
                    {
                        rCatalogo[6] = metadatos[5].ToString();
                    }

                    if (metadatos[6] != null && !string.IsNullOrEmpty(metadatos[6].ToString().Trim()))
                    {
                        // FechaEmision, FechaCertificacion, Monto and FechaCancelacion are
                        // converted with the current culture; a value that does not parse throws,
                        // and LoadFiles reports the failure for the whole folder.
                        rCatalogo[7] = Convert.ToDateTime(metadatos[6].ToString());
                    }

                    if (metadatos[7] != null && !string.IsNullOrEmpty(metadatos[7].ToString().Trim()))
                    {
                        rCatalogo[8] = Convert.ToDateTime(metadatos[7].ToString());
                    }

                    if (metadatos[8] != null && !string.IsNullOrEmpty(metadatos[8].ToString().Trim()))
                    {
                        rCatalogo[9] = Convert.ToDouble(metadatos[8].ToString());
                    }

                    if (metadatos[9] != null && !string.IsNullOrEmpty(metadatos[9].ToString().Trim()))
                    {
                        rCatalogo[10] = metadatos[9].ToString();
                    }

                    if (metadatos[10] != null && !string.IsNullOrEmpty(metadatos[10].ToString().Trim()))
                    {
                        rCatalogo[11] = metadatos[10].ToString();
                    }

                    if (metadatos[11] != null && !string.IsNullOrWhiteSpace(metadatos[11].ToString()) && !string.IsNullOrEmpty(metadatos[11].ToString().Trim()))
                    {
                        rCatalogo[12] = Convert.ToDateTime(metadatos[11].ToString());
                    }

                    dtCatalago.Rows.Add(rCatalogo);
                }
            }
            }
            return dtCatalago;
        }

        /// <summary>
        /// Funcion para cargar la estructura del catálogo
        /// </summary>
        /// <param name="Table">{DataTable}Tabla</param>
        private void CargarEstructuraTabla(DataTable Table)
        {
            /*
             * NUM_DOC
                UUID|
                RFCEmisor|
                NombreEmisor|
                RfcReceptor|
                NombreReceptor|
                RfcPac|
                FechaEmision|
                FechaCertificacion|
                Monto|
                EfectoComprobante|
                Estatus|
                FechaCancelacion
             */

            Table.Columns.Add("NUM_DOC", typeof(int));
            // The names matter beyond this method: the Select filters query FechaEmision and the
            // RFC columns by name, while LoadFile fills all columns by position.
            Table.Columns.Add("UUID", typeof(string));
            Table.Columns.Add("RFCEmisor", typeof(string));
            Table.Columns.Add("NombreEmisor", typeof(string));
            Table.Columns.Add("RfcReceptor", typeof(string));
            Table.Columns.Add("NombreReceptor", typeof(string));
            Table.Columns.Add("RfcPac", typeof(string));
            Table.Columns.Add("FechaEmision", typeof(DateTime));
            Table.Columns.Add("FechaCertificacion", typeof(DateTime));
            Table.Columns.Add("Monto", typeof(double));
            Table.Columns.Add("EfectoComprobante", typeof(string));
            Table.Columns.Add("Estatus", typeof(string));
            Table.Columns.Add("FechaCancelacion", typeof(DateTime));
        }

        /// <summary>
        /// Genera un log de los suceso ocurrido en el proceso.
        /// </summary>
        /// <param name="msg">{string} Error a  guardar.</param>
        private void Log(string msg)
        {
            // Messages logged through this overload also become the feedback text returned to the
            // server.
            Log(msg, true);
        }

        /// <summary>
        /// Genera un log de los suceso ocurrido en el proceso.
        /// </summary>
        /// <param name="msg">{string} Error a  guardar.</param>
        private void Log(string msg, bool IsFeedBack)
        {
            try
            {
                if (IsFeedBack)
                {
                    // Keeps only the newest feedback message; earlier ones are replaced.
                    _ServerZeroFeedBack = msg.Trim();
                }

                // A null ExecutionPath makes Path.Combine throw, which lands in the catch and goes
                // to the console.
                string path = Path.Combine(ExecutionPath, "AuditaNetTMP");

                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                // One file per day, named from the current date; entries are appended, so earlier
                // lines of the day are kept.
                string LOG = Path.Combine(path, string.Format("LOG_ANDC_{0}.txt", DateTime.Now.ToString("yyyyMMdd")));
                // Each line starts with a millisecond timestamp followed by the message.
                string Error = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(LOG, Error);

            }
            catch (Exception ex)
            {
                // Logging failures go to the console and are not thrown, so a logging problem does
                // not stop the flow that logged.
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        /// <summary>
        /// Descarga y procesa los metadatos.
        /// </summary>
        /// <param name="SATWSSolicitudInfo">{CLS_SolicitudInfo} Objeto con la solicitud aprobada por el SAT (DEPENDENCIAS: Clase CLS_AnalisisMetadatos)</param>
        /// <returns>{string} Ruta del zip descargado</returns>
        public string DownloadPackage(ref CLS_SolicitudInfo SATWSSolicitudInfo, CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                //Verificar datos.
                if (iVerificacion == null || iVerificacion.Paquetes.Count <= 0)
                {
                    // A verification without packages stops here; a null one, which GetTotalCFDIs
                    // reports as -1, also stops here.
                    throw new Exception("Se esperaba la información de los paquetes a descargar");
                }

                //Cargar config
                CLS_GeneralConfig_BAL GeneralBAL = new CLS_GeneralConfig_BAL();

                CLS_GeneralConfig_Info GeneralInfo = GeneralBAL.GetGeneralConfigInfo();
                if (GeneralInfo == null)
                {
                    throw new Exception("No existe una configuración general");
                }

                // When DownloadZipPath is rooted, Path.Combine drops ExecutionPath and the
                // configured path is used as given.
                string PathSave = Path.Combine(ExecutionPath, GeneralInfo.DownloadZipPath, "Metadatos");

                // Only prints a folder named from up to the first 36 characters of the first
                // package id in lower case; that folder is not created or passed on.
                if (!string.IsNullOrWhiteSpace(iVerificacion.Paquetes[0].IdPaquete) && iVerificacion.Paquetes[0].IdPaquete.Length > 0)
                {
                    //El nombre de la carpeta es el primer 36 caracteres de un paquete, aunque son los mismos para todos cuyo rango de fechas se seleccione manualmente, no debería de
                    //haber problema de que se sobrepongan
                    Console.WriteLine("Ruta de descarga: " + Path.Combine(PathSave, iVerificacion.Paquetes[0].IdPaquete.ToLower().Substring(0, Math.Min(36, iVerificacion.Paquetes[0].IdPaquete.Length))));
                }


                string Error = string.Empty;
                // Downloads only the first package; errors come back through the Error string
                // rather than an exception, so it is checked before the result is used.
                CLS_DescargaInfo DescargaInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, PathSave, ref Error, iVerificacion.Paquetes[0]);

                if (!string.IsNullOrEmpty(Error))
                {
                    throw new Exception(Error);
                }

                if (DescargaInfo != null)
                {
                    // Extraction happens before returning, so the caller can read the text files
                    // as soon as it has the path.
                    ExtractFiles(DescargaInfo.RutaZip, DescargaInfo.NombreZip);
                }
                else
                {
                    Log("La descarga no devolvió ningún valor.");
                }

                // A null result means nothing was downloaded; SendSolicitud treats it as a
                // failure.
                return DescargaInfo != null ? DescargaInfo.RutaZip : null;
            }
            catch (Exception ex)
            {
                throw new Exception("DownloadPackage: " + ex.Message);
            }
        }

        /// <summary>
        /// Descomprime los archivos obtenidos del SAT.
        /// </summary>
        /// <param name="Path">{string} Ruta del ZIP descargado desde el las respuesta del WebService.</param>
        /// <param name="FileName">{string} Nombre del archivo zip.</param>
        public void ExtractFiles(string Path, string FileName)
        {
            try
            {
                string PathDst;
                // Removes the file name text from the zip path to get its folder, so C:\x\pkg.zip
                // with pkg.zip gives C:\x\; Replace removes every occurrence, so the name must not
                // also appear earlier in the path.
                PathDst = Path.Replace(FileName, "");

                if (!Directory.Exists(PathDst))
                {
                    Directory.CreateDirectory(PathDst);
                }

                // Path here is the string parameter, which hides System.IO.Path, so the folder
                // check below names System.IO.Path in full.
                using (ZipFile zipFile = ZipFile.Read(Path))
                {
                    // Every entry is checked before anything is written, so a single entry
                    // resolving outside the folder stops the whole extraction.
                    foreach (ZipEntry entry in zipFile)
                    {
                        if (!EstaDentroDeCarpeta(PathDst, System.IO.Path.Combine(PathDst, entry.FileName)))
                        {
                            throw new Exception("El zip contiene una ruta no válida: " + entry.FileName);
                        }
                    }

                    //Con esto nos aserguramos que no va a duplicar los metadatos descargados.
                    zipFile.ExtractAll(PathDst, ExtractExistingFileAction.OverwriteSilently);
                    zipFile.Dispose();
                }

            }
            catch (Exception ex)
            {
                throw new Exception("ExtractFiles: " + ex.Message);
            }
        }

        /// <summary>
        /// Genera las Solicitudes a Partir del Rango de Fechas.
        /// </summary>
        /// <param name="SolicitudUsuario">{CLS_SolicitudUsuario_Info} Datos generales de la solicitud.</param>
        /// <param name="rangoFechas">{List<Rango>} Rango de fechas a la cuales se dividira la solicitud.</param>
        /// <returns>{List<CLS_SolicitudInfo>}Lista con solicitudes generadas</returns>
        public List<CLS_SolicitudInfo> GetSolicitudesSAT(CLS_SolicitudUsuario_Info SolicitudUsuario, List<Rango> rangoFechas)
        {
            try
            {
                List<CLS_SolicitudInfo> SolicitudesSAT = new List<CLS_SolicitudInfo>();

                if (_CompaniaInfo == null || _CompaniaInfo.Id <= 0 || string.IsNullOrWhiteSpace(_CompaniaInfo.Rfc))
                {
                    throw new Exception("No se cargó correctamente los datos de la empresa.");
                }

                // One request per range, in the same order; an empty range list gives an empty
                // result.
                foreach (Rango rango in rangoFechas)
                {
                    SolicitudesSAT.Add(BuildSolicitudSAT(rango, SolicitudUsuario, _CompaniaInfo.Rfc));
                }

                return SolicitudesSAT;
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesSAT: " + ex.Message);
            }
        }

        /// <summary>
        /// Genera una solicitud en base a un rango de fechas y una solicitud base del usuario.
        /// </summary>
        /// <param name="rangoFecha">{Rango} Rango de fechas para la solicitud.</param>
        /// <param name="SolicitudUsuario">{CLS_SolicitudUsuario_Info} Datos generales de la solicitud.</param>
        /// <param name="CompanyRFC">{string} RFC de la empresa del usuario.</param>
        /// <returns>{CLS_SolicitudInfo} Informacion de la solicitud generada.</returns>
        private CLS_SolicitudInfo BuildSolicitudSAT(Rango rangoFecha, CLS_SolicitudUsuario_Info SolicitudUsuario, string CompanyRFC)
        {
            try
            {
                CLS_GeneralConfig_Info iConfigInfo = new CLS_GeneralConfig_Info();
                // The general configuration is read again for every range, and its auto-import
                // flags are copied onto each request.
                iConfigInfo = GralConfigBAL.GetGeneralConfigInfo();

                // RFC roles follow the same rule as GetTotalCFDIs; each request starts as Nueva
                // with an empty Padre, which the demo flow fills.
                return new CLS_SolicitudInfo()
                {
                    IdSolicitudUsuario = SolicitudUsuario.IdInterno,
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = Convert.ToDateTime(rangoFecha.Inicial.ToString("s")), //Se formatear las fechas eliminamos los milisegundos. Sugerido en doc SAT.
                    FechaFinal = Convert.ToDateTime(rangoFecha.Final.ToString("s")), //Se formatear las fechas eliminamos los milisegundos. Sugerido en doc SAT.
                    RFCSolicitante = CompanyRFC,
                    RFCEmisor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? CompanyRFC : "",
                    RFCReceptor = SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos ? CompanyRFC : "",
                    EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Nueva,
                    TipoSolicitud = "CFDI",
                    ImportClients = iConfigInfo.AutoImmportClient,
                    ImportEmployes = iConfigInfo.AutoImmportTrabajador,
                    ImportProducts = iConfigInfo.AutoImmportProduct,
                    ImportSuppliers = iConfigInfo.AutoImmportSupplier,
                    ImportEmployesProduct = iConfigInfo.AutoImportTrabajadorProduct,
                    ImportSuplierProduct = iConfigInfo.AutoImportSupplierProduct,
                    Padre = string.Empty
                };
            }
            catch (Exception ex)
            {
                throw new Exception("BuildSolicitudSAT: " + ex.Message);
            }
        }

        /// <summary>
        /// Metodo que genera informacion necesaria para crear un registro en la bitacora de solicitudes
        /// </summary>
        /// <param name="solicitudInfo">{List} parametro Informacion de una solicitud de SAT a nivel local</param>
        /// <returns></returns>
        private List<CLS_controlsolicitudInfo> BuildControlSolicitudInfo(List<CLS_SolicitudInfo> solicitudInfo)
        {
            try
            {
                List<CLS_controlsolicitudInfo> iListInfo = new List<CLS_controlsolicitudInfo>();
                // One control entry per SAT request, each starting and ending as Nueva with the
                // Enviar action, one attempt and code 5000; formatting with yyyy-MM-dd and parsing
                // back keeps today's date at midnight.
                foreach (CLS_SolicitudInfo itemSolicitudInfo in solicitudInfo)
                {
                    CLS_controlsolicitudInfo controlSolicitudInfo = new CLS_controlsolicitudInfo()
                    {
                        idSolicitudUsuario = itemSolicitudInfo.IdSolicitudUsuario,
                        estatusA = CLS_EstatusInfo.valEstatus.Nueva,
                        estatusN = CLS_EstatusInfo.valEstatus.Nueva,
                        accion = CLS_AccionInfo.Acciones.Enviar,
                        Fecha = Convert.ToDateTime(DateTime.Now.ToString("yyyy-MM-dd")),
                        resultado = "OK",
                        codigo = "5000",
                        mensaje = "",
                        encola = 0,
                        intentos = 1,

                    };

                    iListInfo.Add(controlSolicitudInfo);
                }
                return iListInfo;
            }
            catch (Exception ex)
            {
                throw new Exception("BuildControlSolicitud: " + ex.Message);
            }
        }

        /// <summary>
        /// Verifica si la solicitud del cliente ya existe en el servidor central para obtener los id de la solicitud.
        /// </summary>
        /// <param name="SATWSSolicitudInfo">{CLS_SolicitudInfo} Datos generales de la solicitud generada.</param>
        /// <param name="Id">{int} Id de la solicitud encontrada.</param>
        /// <param name="Estatus">{string} Estatus de la solicitud encontrada.</param>
        /// <param name="IdSolicitudSAT">{string} Id de la solicitud encontrada.</param>
        /// <returns>{bool} Verdadero si existe la solicitud, falso si en caso contrario.</returns>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT)
        {
            try
            {
                Dictionary<string, string> parameters = new Dictionary<string, string>();
                // The hour uses H without a leading zero, so nine in the morning is sent as
                // 9:00:00 rather than 09:00:00.
                parameters.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                parameters.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                parameters.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                parameters.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                parameters.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                parameters.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);

                // The query is wrapped as a Solicitud call, and the answer is an XML document read
                // back through GetValueAttrib.
                XDocument XMLIn = _RequestService.CreateXML_Call("Solicitud", parameters);
                XDocument XMLOut = _RequestService.GetRequestSAT(XMLIn);

                string Value = _RequestService.GetValueAttrib(XMLOut, "Response", "Answer", "Result", "Value");
                string Message = _RequestService.GetValueAttrib(XMLOut, "Response", "Answer", "Result", "Message");
                string Comments = _RequestService.GetValueAttrib(XMLOut, "Response", "Answer", "Result", "Comments");

                // Non-empty Comments is thrown as the error; otherwise Value decides whether a
                // request was found.
                if (!string.IsNullOrEmpty(Comments))
                {
                    throw new Exception(Comments);
                }
                else
                {
                    // A positive Value is the found request's id; zero, a negative number or a
                    // missing value (Convert.ToInt32 on null gives 0) means no match, while
                    // non-numeric text throws.
                    if (Convert.ToInt32(Value) > 0)
                    {
                        // Id, status and SAT request id go back through the ref parameters only
                        // when a match is found.
                        Id = Convert.ToInt32(Value);
                        Estatus = _RequestService.GetValueAttrib(XMLOut, "Response", "Entities", "Entity", "StatusSAT");
                        IdSolicitudSAT = _RequestService.GetValueAttrib(XMLOut, "Response", "Entities", "Entity", "IdRequestSAT");
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Genera un rango de fechas si el total de comprobantes es superior a 200,000 por rango.
        /// </summary>
        /// <param name="Solicitud">{CLS_SolicitudUsuario_Info} Solicitud del usuario.</param>
        /// <param name="Metadatos">{DataTable} Metadatos descargados del SAT.</param>
        /// <returns></returns>
        public List<Rango> GenerarRangosFechas(CLS_SolicitudUsuario_Info Solicitud, DataTable Metadatos)
        {
            try
            {
                DateTime FechaInicial = Solicitud.FechaInicial;
                DateTime FechaFinal = Solicitud.FechaFinal;

                // Day entries for the requested period; each visited day is counted against the
                // metadata and either extends the current range or closes it.
                List<CLS_SatCfdiDiarioInfo> rangoFechaInterval = CLS_SatCfdiDiario_BAL.GetDaysFromRank(FechaInicial, FechaFinal);
                List<CLS_SolicitudInfo> rangoSolicitudes = new List<CLS_SolicitudInfo>();
                List<Rango> rangoFechas = new List<Rango>();
                int IdFecha = 1;
                DateTime UltimaFecha = DateTime.MinValue;
                string Filto = string.Empty;
                int Totales = 0;

                // The first range is not in the list yet; it is added on the first pass, once its
                // start is known.
                Rango rango = new Rango() { Id = IdFecha };

                int valida = 0;
                for (int i = 0; i < rangoFechaInterval.Count - 1; i++)
                {
                    FechaInicial = rangoFechaInterval[i].Fecha;
                    // Covers a whole day to the last second, 00:00:00 to 23:59:59, and UltimaFecha
                    // is the end of the previous day, used when a range must close before today.
                    FechaFinal = rangoFechaInterval[i].Fecha.AddDays(1).AddSeconds(-1);
                    UltimaFecha = FechaFinal.AddDays(-1);

                    switch (Solicitud.TipoComprobante)
                    {
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                            Filto = string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", FechaInicial, FechaFinal, _CompaniaInfo.Rfc);
                            break;

                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                            // Received CFDIs leave out those whose issuer is also the company.
                            Filto = string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{3}'", FechaInicial, FechaFinal, _CompaniaInfo.Rfc, _CompaniaInfo.Rfc);
                            break;

                        default:
                            throw new Exception("Tipo de comprobante desconocido.");
                    }

                    DataRow[] row = Metadatos.Select(Filto);
                    // Totales accumulates across days until the limit is hit and then restarts with
                    // the new range's first day, so the total stored on a range is the running sum
                    // of its days.
                    Totales += row.Length;

                    // The current range grows to the end of today until the running total reaches
                    // the SAT limit.
                    rango.Final = FechaFinal;
                    // Example: daily counts of 90,000, 80,000 and 70,000 reach 240,000 on the
                    // third day, so the range closes at the end of the second day holding 170,000
                    // and a new one starts on the third.
                    if (Totales >= _LimiteCFDIsSAT)
                    {
                        rango.Final = UltimaFecha;
                        IdFecha++;

                        // IsValidDate returns 0 when no request exists yet for the closed range,
                        // or minus the number of days it stepped back after finding existing ones,
                        // having already moved this range's Final back by that many days.
                        valida = IsValidDate(rango, Solicitud);
                        if (valida == 0)
                        {
                            // Today starts the new range, and its count becomes the new running
                            // total below.
                            rango = new Rango() { Id = IdFecha, Inicial = FechaInicial };
                        }
                        else
                        {
                            // Steps the loop back so the days given up by the closed range are
                            // counted again in the new one; a step before the first day throws.
                            i = i + valida;

                            if (i < 0)
                            {
                                throw new Exception("La fecha no puede ser procesada");
                            }

                            rango = new Rango() { Id = IdFecha, Inicial = FechaInicial.AddDays(valida) };
                            // El siguiente ciclo vuelve a contar el día inicial del nuevo rango.
                            i--;
                        }

                        // After a step back the total restarts at 0, because those days are
                        // counted again on the following passes.
                        Totales = valida == 0 ? row.Length : 0;
                    }
                    rango.TotalComprobantes = Totales;
                    // A range is added once, when no range with the current Id is in the list yet;
                    // later passes update the same object through the list, so its Final and total
                    // keep changing after it is added.
                    if (rangoFechas.Find((Rango p) => p.Id == IdFecha) == null)
                    {
                        // valida is reset once used, so only the range created after a step back
                        // gets its start shifted.
                        rango.Inicial = FechaInicial.AddDays(valida);
                        rangoFechas.Add(rango);
                        valida = 0;
                    }
                }
                return rangoFechas;
            }
            catch (Exception ex)
            {
                throw new Exception("GenerarSolicitudesSAT: " + ex.Message);
            }
        }

        //Para Validar una fecha en su exitencia en la base de SAT y en la base de AuditaNET
        public int IsValidDate(Rango rango, CLS_SolicitudUsuario_Info solicitud)
        {
            int validateRank = 0;
            string Estatus = string.Empty;
            string IdSolitud = string.Empty;
            int DateBack = 0;
            // Rejects a range whose end fell before its start; the day-by-day recursion ends here
            // with an exception if every shorter range also exists.
            if (rango.Final < rango.Inicial)
            {
                throw new Exception("El rango de fechas no valido. La fecha final es menor a la fecha inicial.");
            }

            // RFC roles follow the type: Emitidos sets the issuer, Recibidos the receiver, and any
            // other type leaves both unset.
            CLS_SolicitudInfo sol = new CLS_SolicitudInfo()
            {
                FechaInicial = rango.Inicial,
                FechaFinal = rango.Final,
                TipoSolicitud = solicitud.TipoSolicitud,
                RFCSolicitante = _CompaniaInfo.Rfc
            };

            switch (solicitud.TipoComprobante)
            {
                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                    sol.RFCEmisor = _CompaniaInfo.Rfc;
                    break;

                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                    sol.RFCReceptor = _CompaniaInfo.Rfc;
                    break;
            }

            CLS_Solicitud_BAL SolicitudExist = new CLS_Solicitud_BAL();

            //Buscar en AuditaNET, verificar si existe una solicitud.
            Log("Verificando existencia de solicitud en base de datos local...");

            bool error = true;

            // The local lookup returns a request id or 0; only on 0 is the central server asked.
            validateRank = SolicitudExist.SolicitudExist(sol);

            //Si no existe en AuditaNET buscar en servidor central.
            Log("Verificando existencia de solicitud en base de datos central...");

            if (validateRank == 0)
            {
                error = !ExistRequestOnServer(sol, ref validateRank, ref Estatus, ref IdSolitud);
            }
            else
            {
                error = false;
                SolicitudExist.GetEntityObject(validateRank);
            }

            // Trace: if requests exist for ranges ending on day 5 and day 4 but not day 3, the
            // calls return -1 + (-1 + 0) = -2 and the caller's range now ends on day 3, changed in
            // place.
            if (!error)
            {
                DateBack = -1;

                rango.Final = rango.Final.AddDays(DateBack);

                DateBack = DateBack + IsValidDate(rango, solicitud);
            }

            return DateBack;
        }
        // Para Validar una fecha en su exitencia en la base de SAT y en la base de AuditaNET
        public int IsValidDate(DateTime FechaInicial, DateTime FechaFinal, CLS_SolicitudUsuario_Info solicitud, string ConnectionString)
        {
            int validateRank = 0;
            string Estatus = string.Empty;
            string IdSolitud = string.Empty;
            int DateBack = 0;

            if (FechaFinal < FechaInicial)
            {
                throw new Exception("El rango de fechas no valido. La fecha final es menor a la fecha inicial.");
            }

            CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
            // The company is reloaded on every call, including each recursive one, and replaces
            // the shared _CompaniaInfo.
            _CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

            CLS_SolicitudInfo sol = new CLS_SolicitudInfo()
            {
                FechaInicial = FechaInicial,
                FechaFinal = FechaFinal,
                TipoSolicitud = solicitud.TipoSolicitud,
                RFCSolicitante = _CompaniaInfo.Rfc
            };

            switch (solicitud.TipoComprobante)
            {
                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                    sol.RFCEmisor = _CompaniaInfo.Rfc;
                    break;

                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                    sol.RFCReceptor = _CompaniaInfo.Rfc;
                    break;
            }

            CLS_Solicitud_BAL SolicitudBAL = new CLS_Solicitud_BAL();

            //Buscar en AuditaNET, verificar si existe una solicitud.
            Log("Verificando existencia de solicitud en base de datos local...");

            bool error = true;

            validateRank = SolicitudBAL.SolicitudExist(sol);

            //Si no existe en AuditaNET buscar en servidor central.
            Log("Verificando existencia de solicitud en base de datos central...");

            if (validateRank == 0)
            {
                error = !ExistRequestOnServer(sol, ref validateRank, ref Estatus, ref IdSolitud);
            }
            else
            {
                error = false;
                //Efectuamos la solicitud y obtenemos sus datos para descargar.
                CLS_SolicitudInfo aux = SolicitudBAL.GetEntityObject(validateRank);
                IdSolitud = aux.IdSolicitud;
                Estatus = CLS_Solicitud_BAL.GetEstatusEquivalent(aux.EstatusAuditaNET);
            }

            if (!error)
            {
                DateBack = -1;

                // Unlike the Rango overload this only shortens a local copy, so the caller learns
                // the shift only from the returned count; ConnectionString is passed to the
                // recursive call unchanged.
                FechaFinal = FechaFinal.AddDays(DateBack);

                DateBack = DateBack + IsValidDate(FechaInicial, FechaFinal, solicitud, ConnectionString);
            }

            return DateBack;
        }

        public void SaveCfdiDiario(DataTable MetadataSAT, CLS_SolicitudUsuario_Info Solicitud)
        {
            try
            {
                // A null or empty table throws, so the send flows stop before any range or request
                // is saved when no metadata rows were loaded.
                if (MetadataSAT != null && MetadataSAT.Rows.Count > 0)
                {
                    List<CLS_SatCfdiDiarioInfo> dias = CLS_SatCfdiDiario_BAL.GetDaysFromRank(Solicitud.FechaInicial, Solicitud.FechaFinal);
                    CLS_SatCfdiDiario_BAL SAT_CfdiDiario = new CLS_SatCfdiDiario_BAL();
                    CLS_CompaniaBAL COMPANIA_BAL = new CLS_CompaniaBAL();
                    // Loads its own company copy rather than relying on _CompaniaInfo.
                    CLS_CompaniaInfo COMPANIA_INFO = COMPANIA_BAL.GetCompaniaInfo();

                    foreach (CLS_SatCfdiDiarioInfo item in dias)
                    {
                        string Filtro = string.Empty;
                        DateTime FechaInicioDia = item.Fecha;
                        // Each day is filtered from 00:00:00 to 23:59:59 with the same RFC rules
                        // as GenerarRangosFechas, and the type is stamped on the day entry before
                        // saving.
                        DateTime FechaFinDia = item.Fecha.AddDays(1).AddSeconds(-1);
                        switch (Solicitud.TipoComprobante)
                        {
                            case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                                Filtro = string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", FechaInicioDia, FechaFinDia, COMPANIA_INFO.Rfc);
                                item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                                break;

                            case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                                item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                                Filtro = string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{3}'", FechaInicioDia, FechaFinDia, COMPANIA_INFO.Rfc, COMPANIA_INFO.Rfc);
                                break;

                            default:
                                throw new Exception("Tipo de solicitud no admitido.");
                        }

                        if (string.IsNullOrWhiteSpace(Filtro))
                        {
                            throw new Exception("Filtro vacio.");
                        }
                        DataRow[] row = MetadataSAT.Select(Filtro);
                        item.Cantidad = row != null && row.Length > 0 ? row.Length : 0;
                        item.MasQuinientos = false; //Siempre es falso por que si se excediera no se podria llegar a esta funcionalidad.

                        // Days with no matching CFDIs are not saved.
                        if (item.Cantidad > 0)
                        {
                            SAT_CfdiDiario.Save(item);
                        }
                    }
                }
                else
                {
                    throw new Exception("No se encontraron registros.");
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SaveCfdiDiario: " + ex.Message);
            }
        }

        /// <summary>
        /// Descarga archivos desde un directorio remoto de http a un directorio local de manera similar a un semaforo.
        /// </summary>
        /// <param name="Url">{string} Url o destino donde se encuentra elm archivo a descargar.</param>
        /// <param name="FolderDestiny">{string} Carpeta destino donde se guardara el archivo descargado.</param>
        /// <param name="NameFile">{string} Nombre del archivo a descargar de la web.</param>
        public void DownloadFile(string Url, string FolderDestiny, string NameFile)
        {
            try
            {
                // Locking on the client serializes this download with DownloadConfig and other
                // DownloadFile calls on the same instance.
                lock (_WebCliente)
                {

                    if (!Directory.Exists(FolderDestiny))
                    {
                        Directory.CreateDirectory(FolderDestiny);
                    }

                    // Writes FolderDestiny\NameFile, replacing an existing file of that name; an
                    // invalid URL throws UriFormatException, reported with the method name.
                    _WebCliente.DownloadFile(new Uri(Url), Path.Combine(FolderDestiny, NameFile));
                }
            }
            catch (Exception ex)
            {
                throw new Exception("DownloadFile: " + ex.Message);
            }
        }

        /// <summary>
        /// Descarga el archivo de configuración de las solicitiudes demo.
        /// </summary>
        public void DownloadConfig()
        {
            try
            {
                lock (_WebCliente)
                {
                    CLS_GeneralConfig_BAL _GeneralBAL = new CLS_GeneralConfig_BAL();

                    CLS_GeneralConfig_Info _GeneralInfo = _GeneralBAL.GetGeneralConfigInfo();

                    //Se debe de configurar una direccion donde se guardaran los archivos temporal o permanente.
                    if (_GeneralInfo == null)
                    {
                        throw new Exception("No existe una configuración general");
                    }

                    // A path containing ":\" is treated as absolute: "D:\Data" gives
                    // D:\Data\Metadatos\Demo, while "Data" gives
                    // ExecutionPath\Data\Metadatos\Demo.
                    index = _GeneralInfo.DownloadZipPath.IndexOf(@":\");

                    if (index < 0)
                    {
                        Directorio = Path.Combine(ExecutionPath, _GeneralInfo.DownloadZipPath, @"Metadatos\Demo");
                    }
                    else
                    {
                        Directorio = Path.Combine(_GeneralInfo.DownloadZipPath, @"Metadatos\Demo");
                    }

                    string Archivo = Path.Combine(Directorio, "FilesDemos.txt");

                    //Si no existe el archivo de configuración se procede a descargar.
                    if (!File.Exists(Archivo))
                    {
                        if (!Directory.Exists(Directorio))
                        {
                            Directory.CreateDirectory(Directorio);
                        }

                        _WebCliente.DownloadFile(new Uri(_DefaultUrlConfig), Archivo);
                    }
                    else //Si existe el archivo se verifica que no sea del mismo dia.
                    {
                        // The copy is refreshed when its creation date differs from today,
                        // compared as short date strings in the current culture.
                        DateTime FechaCreacion = File.GetCreationTime(Path.Combine(Directorio, "FilesDemos.txt"));
                        if (!DateTime.Now.ToShortDateString().Equals(FechaCreacion.ToShortDateString()))
                        {
                            // Up to ten tries, each waiting 0 to 9 seconds (Random.Next(10) times
                            // 1000 ms) while the file is open elsewhere; if all ten find it open,
                            // the old copy is kept.
                            for (int i = 0; i < 10; i++)
                            {
                                if (!FileIsOpen(Archivo))
                                {
                                    if (!Directory.Exists(Directorio))
                                    {
                                        Directory.CreateDirectory(Directorio);
                                    }

                                    _WebCliente.DownloadFile(new Uri(_DefaultUrlConfig), Archivo);
                                    break;
                                }
                                else
                                {
                                    Thread.Sleep(1000 * new Random().Next(10));
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (ex != null)
                {
                    throw new Exception("DownloadConfig: " + ex.Message);
                }
            }
        }

        /// <summary>
        /// Verifica si un archivo esta siendo accesado por otro proceso para no afectar dicho proceso.
        /// </summary>
        /// <param name="Path">{string} Path donde se encuentra el archivo.</param>
        /// <returns>{bool} True si esta en uso, false si no.</returns>
        public bool FileIsOpen(string Path)
        {
            try
            {
                // Opening for write fails with IOException while another handle blocks it;
                // File.OpenWrite creates a missing file, so checking a path that does not exist
                // leaves an empty file and returns false.
                using (FileStream stream = File.OpenWrite(Path))
                {
                    stream.Close();
                }
                return false;
            }
            catch (IOException)
            {
                // Only IOException counts as in use; other exceptions, such as denied access,
                // propagate to the caller.
                return true;
            } 
        }

        /// <summary>
        /// Carga el archivo de configuración a un datatable.y retorna el mismo.
        /// </summary>
        /// <returns></returns>
        public DataTable LoadFileConfig()
        {
            try
            {
                int Contador = 0;
                DataTable dtCatalago = new DataTable();

                // Up to ten attempts: a file found open counts as one and retries at once, while
                // an IOException during the read counts as one and waits 0 to 9 seconds.
                while (Contador < 10)
                {
                    try
                    {
                        string Archivo = string.Empty;

                        CLS_GeneralConfig_BAL GeneralBAL = new CLS_GeneralConfig_BAL();
                        CLS_GeneralConfig_Info GeneralInfo = GeneralBAL.GetGeneralConfigInfo();

                        //Se debe de configurar una direccion donde se guardaran los archivos temporal o permanente.
                        if (GeneralInfo == null)
                        {
                            throw new Exception("No existe una configuración general");
                        }

                        //Buscar en ExecultionPath y absoluta por Index.
                        index = GeneralInfo.DownloadZipPath.IndexOf(@":\");
                        // Same absolute-path rule as DownloadConfig, recomputed here instead of
                        // reading Directorio.
                        if (index < 0)
                        {
                            Archivo = Path.Combine(ExecutionPath, GeneralInfo.DownloadZipPath, @"Metadatos\Demo", "FilesDemos.txt");
                        }
                        else
                        {
                            Archivo = Path.Combine(GeneralInfo.DownloadZipPath, @"Metadatos\Demo", "FilesDemos.txt");
                        }

                        // If every attempt finds the file open, the loop ends and the table comes
                        // back with no columns and no rows.
                        if (FileIsOpen(Archivo))
                        {
                            Contador++;
                            continue;
                        }

                        // Columns are added once, before the first read; their order matches the
                        // field positions below.
                        if (dtCatalago.Columns.Count < 1)
                        {
                            dtCatalago.Columns.Add("FechaInicial", typeof(DateTime));
                            dtCatalago.Columns.Add("FechaFinal", typeof(DateTime));
                            dtCatalago.Columns.Add("Solicitud", typeof(string));
                            dtCatalago.Columns.Add("UrlMetadatos", typeof(string));
                            dtCatalago.Columns.Add("ZipMetadatos", typeof(string));
                            dtCatalago.Columns.Add("TotalMetadatos", typeof(int));
                            dtCatalago.Columns.Add("UrlXmls", typeof(string));
                            dtCatalago.Columns.Add("ZipXmls", typeof(string));
                            dtCatalago.Columns.Add("TotalXmls", typeof(int));
                        }

                        // Same bare-LF removal as LoadFile, rewriting the file in place when it
                        // has CRLF endings.
                        string contenido = File.ReadAllText(Archivo);
                        if (contenido.Contains("\r\n"))
                            File.WriteAllText(Archivo, Regex.Replace(contenido, @"(?<!\r)\n", ""));
                        using (StreamReader file = new StreamReader(Archivo))
                        {
                            DataRow rCatalogo;
                            string row = string.Empty;
                            //Se descarta encabezado.
                            file.ReadLine();

                            while ((row = file.ReadLine()) != null)
                            {
                                // Fields are separated by '|' and exactly nine are required; dates
                                // in fields 0 and 1 and counts in fields 5 and 8 are parsed with
                                // the current culture.
                                string[] metadatos = row.Split('|');
                                if (metadatos.Length == 9)
                                {
                                    rCatalogo = dtCatalago.NewRow();
                                    if (metadatos[0] != null && !string.IsNullOrEmpty(metadatos[0].ToString().Trim()))
                                    {
                                        rCatalogo[0] = Convert.ToDateTime(metadatos[0].ToString());
                                    }
                                    if (metadatos[1] != null && !string.IsNullOrEmpty(metadatos[1].ToString().Trim()))
                                    {
                                        rCatalogo[1] = Convert.ToDateTime(metadatos[1].ToString());
                                    }
                                    if (metadatos[2] != null && !string.IsNullOrEmpty(metadatos[2].ToString().Trim()))
                                    {
                                        rCatalogo[2] = metadatos[2].ToString();
                                    }
                                    if (metadatos[3] != null && !string.IsNullOrEmpty(metadatos[3].ToString().Trim()))
                                    {
                                        rCatalogo[3] = metadatos[3].ToString();
                                    }
                                    if (metadatos[4] != null && !string.IsNullOrEmpty(metadatos[4].ToString().Trim()))
                                    {
                                        rCatalogo[4] = metadatos[4].ToString();
                                    }
                                    if (metadatos[5] != null && !string.IsNullOrEmpty(metadatos[5].ToString().Trim()))
                                    {
                                        rCatalogo[5] = Convert.ToInt32(metadatos[5].ToString());
                                    }
                                    if (metadatos[6] != null && !string.IsNullOrEmpty(metadatos[6].ToString().Trim()))
                                    {
                                        rCatalogo[6] = metadatos[6].ToString();
                                    }
                                    if (metadatos[7] != null && !string.IsNullOrEmpty(metadatos[7].ToString().Trim()))
                                    {
                                        rCatalogo[7] = metadatos[7].ToString();
                                    }
                                    if (metadatos[8] != null && !string.IsNullOrEmpty(metadatos[8].ToString().Trim()))
                                    {
                                        rCatalogo[8] = Convert.ToInt32(metadatos[8].ToString());
                                    }
                                    dtCatalago.Rows.Add(rCatalogo);
                                }
                            }
                        }
                        // A complete read ends the retries.
                        break;
                    }
                    catch (IOException)
                    {
                        Contador++;
                        Thread.Sleep(1000 * new Random().Next(10));
                    }
                }
                return dtCatalago;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadFileConfig: " + ex.Message);
            }
        }

        /// <summary>
        /// Descomprime los archivos demo.
        /// </summary>
        /// <param name="PathZip">{string} Ruta del archivo zip</param>
        /// <param name="ZipName">{string} nombre del archivo zip</param>
        private void ExtractFilesDemo(string PathZip, string ZipName)
        {
            try
            {
                // A blank path is rejected before the zip is opened, and every entry must resolve
                // under PathZip before ExtractAll writes anything.
                if (string.IsNullOrWhiteSpace(PathZip))
                {
                    throw new Exception("No se encontro el archivo zip.");
                }

                ZipFile Zip = ZipFile.Read(PathZip);
                foreach (ZipEntry entry in Zip)
                {
                    if (!EstaDentroDeCarpeta(PathZip, Path.Combine(PathZip, entry.FileName)))
                    {
                        throw new Exception("El zip contiene una ruta no válida: " + entry.FileName);
                    }
                }
                Zip.ExtractAll(PathZip);
            }
            catch (Exception ex)
            {
                throw new Exception("ExtractFilesDemo: " + ex.Message);
            }
        }

        private static bool EstaDentroDeCarpeta(string Carpeta, string Ruta)
        {
            // Both paths are made absolute and lose trailing separators, so ".." parts are
            // resolved before comparing.
            string raiz = Path.GetFullPath(Carpeta).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            string completa = Path.GetFullPath(Ruta).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar);
            // Case-insensitive; the path must equal the folder or start with it plus a separator.
            // Example: with folder C:\a, C:\a\b.txt passes, C:\ab\b.txt fails because C:\a\ is not
            // its prefix, and C:\a\..\b.txt resolves to C:\b.txt and fails.
            return completa.Equals(raiz, StringComparison.OrdinalIgnoreCase)
                || completa.StartsWith(raiz + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase);
        }

        private void ExtractProgress(object sender, ExtractProgressEventArgs e)
        {
            // Acts only after an entry has been extracted, and writes an empty console line once
            // the extracted count reaches the total.
            if (e.EventType == ZipProgressEventType.Extracting_AfterExtractEntry)
            {
                if (e.EntriesExtracted == e.EntriesTotal)
                {
                    Console.WriteLine("");
                }
            }
        }

        #endregion Métodos Generales
    }
}
