/*
 * Takes user requests for SAT downloads, validates them and records each one in both a central and
 * a project database, optionally as a pair of issued and received requests, reporting progress to
 * the caller through a background callback. It also walks a request's date range day by day using
 * stored per-day voucher counts and splits it into sub-ranges under a voucher limit, shrinking
 * ranges already recorded locally or on a remote request service, and turns those ranges into SAT
 * request objects. Other members ask the SAT for a voucher count, download and unzip metadata
 * packages, load tilde- or pipe-separated text files into DataTables, save per-day counts and
 * fetch a demo configuration file. Instance state is shared between calls: the project connection
 * string, company info, the accumulated message text and the WebClient are set by constructors or
 * earlier calls and read by later ones.
 */
using ConnectorSATCore.BusinessLayer;
using ConnectorSATCore.EntityObjects;
using ConnectorSATCore.EntityObjects.Interfaces;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global.Authorization;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.Global;
using SATProcessCore.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Threading;
using System.Xml.Linq;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Clase para enviar las solicitudes ha SAT
    /// </summary>
    public class CLS_EnvioSolicitudUsuario
    {
        #region "Atributos"
        /// <summary>
        /// Limite de comprobantes por solicitud.
        /// </summary>
        public static int _LimiteCFDIsSAT = 200000;
        /// <summary>
        /// Limite de comprobantes por solicitud.
        /// </summary>
        public static readonly int _LimiteCFDIsMetadatos = 1000000;
        /// <summary>
        /// Data-access object behind the ConnectionString and ConnectionStringCentral properties.
        /// Only the constructor taking connection strings creates it, so with the other
        /// constructors those properties have no object to read from or write to.
        /// </summary>
        private CLS_SolicitudUsuario_DAL _RequestUserDAL;

        /// <summary>
        /// Replaced on every BuildSolicitudSAT call, so it only ever holds the configuration object
        /// used by the most recent call.
        /// </summary>
        private CLS_GeneralConfig_BAL _GralConfigBAL;
        /// <summary>
        /// Verification result kept from the last GetTotalCFDIs call; its NumeroCFDIs is what that
        /// method returns.
        /// </summary>
        private CLS_VerificacionInfo _VerificacionInfo;
        /// <summary>
        /// Request object built by GetTotalCFDIs; ExecEnviarSolicitud fills CodEstatus and Mensaje
        /// on this same instance, and the same instance is then passed to ExecVerificarSolicitud.
        /// </summary>
        private CLS_SolicitudInfo _SATWSSolicitudInfo;
        /// <summary>
        /// Background callback used to fire UI events. It comes from a constructor or is created by
        /// Start when missing; SendSolicitud requires it, and the list overload fires HIDE_LOADING
        /// through it in its finally block.
        /// </summary>
        private CLS_BackgroundCallBack _CallBack;
        /// <summary>
        /// Company whose Rfc becomes the requester and, depending on the voucher type, the issuer
        /// or receiver of every SAT request built here. Only the connection-string constructor and
        /// the date-based IsValidDate overload assign it; GetTotalCFDIs, GetSolicitudesSAT and the
        /// Rango IsValidDate read it.
        /// </summary>
        private CLS_CompaniaInfo _CompaniaInfo;
        /// <summary>
        /// Recreated on each ExistRequestOnServer call with the connection string of the request's
        /// project, so it never carries state between checks.
        /// </summary>
        private CLS_RequestService _RequestService;
        private CLS_SolicitudUsuario_BAL _SolicitudUsuario_BAL;
        /// <summary>
        /// SAT request business object; the list-based send methods replace it for each request
        /// with one bound to that request's project connection.
        /// </summary>
        private CLS_Solicitud_BAL _SolicituSAT;
        /// <summary>
        /// Field initializers run before any constructor body, so every constructor can already
        /// read Username and Password from this object when it builds the WebClient.
        /// </summary>
        private Global.Authorization.EnvioSolicitudWsCredentials Credentials = new Global.Authorization.EnvioSolicitudWsCredentials();

        /// <summary>
        /// Also serves as the lock object for DownloadFile and DownloadConfig. In demo mode Start
        /// and SendSolicitud replace it with a WebClient that has no credentials.
        /// </summary>
        private WebClient _WebCliente;
        /// <summary>
        /// Holds the position of the drive marker found in DownloadZipPath by DownloadConfig or
        /// LoadFileConfig; it is only meaningful right after one of those assignments.
        /// </summary>
        private int index;
        private CLS_ServerZeroClient _SZClient;
        /// <summary>
        /// Last message logged as feedback; SZCliente_OnResquest returns it as the description of a
        /// Server Zero feedback request.
        /// </summary>
        private string _ServerZeroFeedBack;
        /// <summary>
        /// True only in the constructors that receive a caller callback; Callback_GralCallBack
        /// forwards events to the caller only when it is set.
        /// </summary>
        private bool _ExecuteInForm;
        /// <summary>
        /// Project connection string used by most methods here, distinct from the ConnectionString
        /// property. SendSolicitud and SendRequest over lists overwrite it for each request's
        /// project, so later calls on the same instance use the last project's connection.
        /// </summary>
        private string _ConnectionString;
        private string _ConnectionStringCentral;
        /// <summary>
        /// Demo folder computed by DownloadConfig from DownloadZipPath.
        /// </summary>
        private string Directorio = string.Empty;
        public string ServerZeroResult;
        /// <summary>
        /// Outcome lines appended by SendSolicitud for each saved or already-existing request,
        /// shared across every request of a list run. The list overload reports the text once at
        /// the end and clears it; AuditaNetService mode clears it outright.
        /// </summary>
        private string msg = string.Empty;
        #endregion

        #region "Propiedades"

        /// <summary>
        /// Copied from the general configuration's EsDemo flag; while it is true no request is
        /// saved or sent.
        /// </summary>
        private bool _IsDemo { get; set; }

        /// <summary>
        /// Obtiene o establece la cadena de conexión.
        /// </summary>
        public string ConnectionString
        {
            // Setting this changes only the data-access object's string; the _ConnectionString
            // field used by the send, download and daily-count methods is left as it was.
            // GetTotalCFDIs, LoadFiles, BuildSolicitudSAT, DownloadConfig and LoadFileConfig read
            // this property instead.
            get { return this._RequestUserDAL.ConnectionString; }
            set { this._RequestUserDAL.ConnectionString = value; }
        }

        /// <summary>
        /// Cadena de Conección del proyecto central.
        /// </summary>
        public string ConnectionStringCentral
        {
            // Like ConnectionString, this reads and writes only the data-access object and leaves
            // the _ConnectionStringCentral field unchanged.
            get { return this._RequestUserDAL.ConnectionStringCentral; }
            set { this._RequestUserDAL.ConnectionStringCentral = value; }
        }

        /// <summary>
        /// Base folder for the log files and for download paths that are relative. It must be set
        /// before those paths are built, because Path.Combine rejects a null argument.
        /// </summary>
        public string ExecutionPath { get; set; }
        /// <summary>
        /// When true, SendSolicitud still assigns the voucher type and new internal identifiers but
        /// skips every existence check and save. SendRequest does not look at it.
        /// </summary>
        public bool generateSolicitudUsuario { get; set; } = false;
        #endregion

        #region "Eventos"

        /// <summary>
        /// Signature of the caller's handler, which receives this instance as sender and the
        /// response info carried by the background event.
        /// </summary>
        public delegate void GralCallBack(object sender, CLS_BackgroundResponseInfo e);

        /// <summary>
        /// Caller delegate stored by the callback-taking constructors and invoked from
        /// Callback_GralCallBack. The other constructors leave it null, but they also leave
        /// _ExecuteInForm false, so it is not invoked through that path.
        /// </summary>
        private event GralCallBack _GralCallBack;
        #endregion

        #region "Constructurs"
        /// <summary>
        /// Inicializa una nueva instancia de la clase CLS_EnvioSolicitudUsuario.
        /// </summary>
        public CLS_EnvioSolicitudUsuario()
        {
            // Creates only the WebClient. No business objects, data-access object, company info or
            // callback are set here; Start creates a callback when one is missing.
            this._WebCliente = new WebClient()
            {
                Credentials = new NetworkCredential(Credentials.Username, Credentials.Password)
            };
        }

        /// <summary>
        /// Inicializa una nueva instancia de la clase CLS_EnvioSolicitudUsuario.
        /// </summary>
        /// <param name="callBack">Propiedades del callback</param>
        /// <param name="gralCallBack">Evento del Callback</param>
        public CLS_EnvioSolicitudUsuario(CLS_BackgroundCallBack callBack, GralCallBack gralCallBack)
        {
            this._CallBack = callBack;
            // Subscribing here routes every event fired through _CallBack.FireEvent to
            // Callback_GralCallBack, which then decides whether to pass it on to the caller.
            this._CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);
            this._ExecuteInForm = true;
            this._GralCallBack = gralCallBack;
            // Both business objects get an empty connection string in this constructor. The save
            // paths build their own business objects from the connection fields instead.
            this._SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL("");
            this._SolicituSAT = new CLS_Solicitud_BAL("");
            this._WebCliente = new WebClient()
            {
                Credentials = new NetworkCredential(Credentials.Username, Credentials.Password)
            };
        }

        /// <summary>
        /// Inicializa una nueva instancia de la clase CLS_EnvioSolicitudUsuario.
        /// </summary>
        /// <param name="callBack">Propiedades del callback</param>
        /// <param name="gralCallBack">Evento del Callback</param>
        /// <param name="ConnectionString">Cadena de conexión</param>
        /// <param name="ConnectionStringCentral">Cadena de conexión del proyecto central</param>
        public CLS_EnvioSolicitudUsuario(CLS_BackgroundCallBack callBack, GralCallBack gralCallBack, string ConnectionString, string ConnectionStringCentral)
        {
            this._ConnectionStringCentral = ConnectionStringCentral;
            this._ConnectionString = ConnectionString;
            this._CallBack = callBack;
            this._CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);
            this._ExecuteInForm = true;
            this._GralCallBack = gralCallBack;
            // Central connection for user requests and project connection for SAT requests,
            // matching the two databases each request is stored in.
            this._SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL(ConnectionStringCentral);
            this._SolicituSAT = new CLS_Solicitud_BAL(ConnectionString);
            this._WebCliente = new WebClient()
            {
                Credentials = new NetworkCredential(Credentials.Username, Credentials.Password)
            };
        }

        /// <summary>
        /// Inicializa una nueva instancia de la clase
        /// </summary>
        /// <param name="ConnectionString">Cadena de conexión del proyecto</param>
        /// <param name="ConnectionStringCentral">Cadena de conexión del proyecto central</param>
        public CLS_EnvioSolicitudUsuario(string ConnectionString, string ConnectionStringCentral = "")
        {
            // A blank argument falls back to CONFIG.SystemConnectionString. The parameter itself
            // is also replaced, so the data-access object and the company lookup below use the
            // resolved value. For example, ("", "") leaves both fields and both business objects
            // on the system connection.
            if (!string.IsNullOrWhiteSpace(ConnectionString)) { this._ConnectionString = ConnectionString; }
            else { this._ConnectionString = CONFIG.SystemConnectionString; ConnectionString = CONFIG.SystemConnectionString; }
            if (!string.IsNullOrWhiteSpace(ConnectionStringCentral)) { this._ConnectionStringCentral = ConnectionStringCentral; }
            else { this._ConnectionStringCentral = CONFIG.SystemConnectionString; ConnectionStringCentral = CONFIG.SystemConnectionString; }
            // This is the only constructor that creates _RequestUserDAL, so it is the only one
            // under which the ConnectionString properties work.
            this._RequestUserDAL = new CLS_SolicitudUsuario_DAL(ConnectionStringCentral);
            // Loads the company from the project database while the object is being built. Any
            // exception from that lookup propagates out of the constructor.
            this._CompaniaInfo = new CLS_CompaniaBAL() { ConnectionString = ConnectionString }.GetCompaniaInfo();
            this._WebCliente = new WebClient()
            {
                Credentials = new NetworkCredential(Credentials.Username, Credentials.Password)
            };
            this._SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL(ConnectionStringCentral);
            this._SolicituSAT = new CLS_Solicitud_BAL(ConnectionString);
        }

        /// <summary>
        /// Central-only variant. _ConnectionString stays null and _SolicituSAT is not created until
        /// the list-based send methods set them for each request's project.
        /// </summary>
        public CLS_EnvioSolicitudUsuario(CLS_BackgroundCallBack callBack, GralCallBack gralCallBack, string ConnectionStringCentral)
        {
            this._ConnectionStringCentral = ConnectionStringCentral;
            this._CallBack = callBack;
            this._CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);
            this._ExecuteInForm = true;
            this._GralCallBack = gralCallBack;
            this._SolicitudUsuario_BAL = new CLS_SolicitudUsuario_BAL(ConnectionStringCentral);
            this._WebCliente = new WebClient()
            {
                Credentials = new NetworkCredential(Credentials.Username, Credentials.Password)
            };
        }
        #endregion

        #region "Methods"

        #region "General"
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            // Events tagged CONTROLARDESDEAQUI are never forwarded. The others reach the caller
            // only when the object was built with a caller callback; for example, a SHOW_LOADING
            // event from a form-built instance is forwarded, while the same event from an instance
            // built only with connection strings is dropped.
            if (e.Response.StepCustom != "CONTROLARDESDEAQUI" && this._CallBack != null && this._ExecuteInForm)
            { this._GralCallBack(this, e.Response); }
        }
        #endregion
        #region "Server Zero"
        /// <summary>
        /// Conecta con el servicio de notificaciones para permitir se controlado remotamente. 
        /// </summary>
        /// <param name="Id">Id unico del proceso que se controlara</param>
        public void ServerZeroConnect(string Id)
        {
            // Registers this process with the Server Zero notification service, using a fixed
            // default identifier when Id is blank. The request handler is attached before Connect,
            // so requests arriving as soon as the connection is made are answered. A failure is
            // logged without updating the feedback text and is not rethrown, so the caller cannot
            // tell whether the connection succeeded.
            try
            {
                CLS_ServerZeroClient.Client_Info clientInfo = new CLS_ServerZeroClient.Client_Info
                {
                    Name = "Envio Solicitudes de Usuario",
                    Description = "Proceso para solicitudes de usuario.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = false
                };

                this._SZClient = new CLS_ServerZeroClient(clientInfo);
                this._SZClient.OnResquest += new ServerZeroRequestHandler(this.SZCliente_OnResquest);
                // Host and port come from the application settings.
                this._SZClient.Connect(SATProcessCore.Properties.Settings.Default.ServerZeroHostName, SATProcessCore.Properties.Settings.Default.ServerZeroPort, 1000);
            }
            catch (Exception ex)
            { Log("ServerZeroConnect: " + ex.Message, false); }
        }

        /// <summary>
        /// Desconecta el control remoto de server zero
        /// </summary>
        public void ServerZeroDisconnect()
        {
            // Does nothing when ServerZeroConnect never created a client, and any error raised by
            // Disconnect is discarded.
            try { if (this._SZClient != null) this._SZClient.Disconnect(); }
            catch { }
        }

        /// <summary>
        /// Evento del servidor de control remoto para responder las peticiones.
        /// </summary>
        /// <param name="sender">Objeto quien manda llamar el evento</param>
        /// <param name="e">Propiedades de evento</param>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, Request e)
        {
            try
            {
                // The response is built from the request's Id so the server can match the answer
                // to its request.
                Response res = new Response(e.Id);

                // Only feedback requests are filled in, with OK set and the last feedback message
                // as the description. Every other request type is answered with a response that
                // keeps the Response defaults.
                if (e.ResquestType == eRequestType.FeedBack)
                {
                    res.OK = true;
                    res.Description = _ServerZeroFeedBack;
                }
                // A response is sent for every request type, not just feedback.
                sender.SendResponse(res);
            }
            catch (Exception ex)
            { Log("SZCliente_OnResquest: " + ex.Message, false); }
        }
        #endregion

        #region "Proceso"
        /// <summary>
        /// Inicia el proceso
        /// </summary>
        /// <param name="Solicitud">Informacion de la solicitud</param>
        public void Start(CLS_SolicitudUsuario_Info Solicitud, bool EnviarAmbos = false)
        {
            try
            {
                // The general configuration is read through _ConnectionString. A missing
                // configuration or one with Id zero or below stops the start, and the exception is
                // rethrown with a "Start:" prefix.
                CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo(_ConnectionString);
                if (GeneralConfigInfo == null || GeneralConfigInfo.Id <= 0)
                { throw new Exception("No se cargo la configuración general"); }
                _IsDemo = GeneralConfigInfo.EsDemo;
                // With an existing callback the send runs on the thread handed to RunMethod.
                // Without one a callback is created and the send runs on the calling thread.
                if (this._CallBack != null)
                {
                    if (!_IsDemo)
                    {
                        // Exceptions raised inside SendSolicitud are handled in that method on the
                        // new thread and do not reach this catch.
                        this._CallBack.RunMethod(new Thread(() => SendSolicitud(Solicitud, EnviarAmbos)));
                    }
                }
                else
                {
                    // A callback that is still null at this point means the instance was built
                    // without a caller callback, so _ExecuteInForm is false and events fired
                    // during the send are not forwarded to any caller.
                    this._CallBack = new CLS_BackgroundCallBack();
                    this._CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);
                    if (!_IsDemo)
                    {
                        SendSolicitud(Solicitud, EnviarAmbos);
                    }
                    else
                    {
                        // In demo mode nothing is saved; the only effect is a new WebClient
                        // without credentials.
                        _WebCliente = new WebClient();
                    }

                }
            }
            catch (Exception ex)
            { throw new Exception("Start: " + ex.Message); }
        }
        /// <summary>
        /// Inicia el proceso
        /// </summary>
        /// <param name="Solicitudes">Informacion de las solicitudes</param>
        public void Start(List<CLS_SolicitudUsuario_Info> Solicitudes, bool EnviarAmbos = false)
        {
            try
            {
                // Unlike the single-request Start, there is no demo check here; the list overload
                // of SendSolicitud checks demo mode for each request's project.
                if (this._CallBack != null)
                { this._CallBack.RunMethod(new Thread(() => SendSolicitud(Solicitudes, EnviarAmbos))); }
                else
                {
                    this._CallBack = new CLS_BackgroundCallBack();
                    this._CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);
                    SendSolicitud(Solicitudes, EnviarAmbos);
                }
            }
            catch (Exception ex)
            { throw new Exception("Start: " + ex.Message); }
        }

        /// <summary>
        /// Envía la solicitud al SAT
        /// </summary>
        private void SendSolicitud(CLS_SolicitudUsuario_Info SolicitudInfo, bool EnviarAmbos)
        {
            try
            {
                // Requires a callback, which Start always ensures before calling. The exception
                // thrown here is caught below and only logged.
                if (this._CallBack == null) { throw new Exception("Callback no inicializado."); }

                // Writes to a per-request log named after IdInterno as well as the general log.
                // Log(..., false) records the text without changing the Server Zero feedback
                // message.
                Funciones.Log("==============================[ ENVIO SOLICITUD INICIADO ]==============================", $"Solicitud_{SolicitudInfo.IdInterno}");
                Log("==============================[ ENVIO SOLICITUD INICIADO ]==============================", false);

                Log("Preparando Solicitud...");
                // In AuditaNetService mode no UI events are fired, here or in the error path.
                if (SolicitudInfo.ModoEnvio != CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService)
                    this._CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOW_LOADING", MssgGral = "Espere un momento", MssgDet = "Preparando Solicitud..." });
                // A validation failure jumps to the catch block, so nothing is saved for an
                // invalid request.
                ObjectIsValid(SolicitudInfo);
                Log("Guardando Solicitud de Usuario...");
                // Both download flags are forced on whatever values the caller supplied.
                SolicitudInfo.Metadatos = true;
                SolicitudInfo.CFDI = true;

                // Business objects are built from the current connection fields on every call, so
                // a list run uses each request's project connection.
                CLS_SolicitudUsuario_BAL SolicitudUsuario_BAL__Central = new CLS_SolicitudUsuario_BAL(_ConnectionStringCentral);
                CLS_SolicitudUsuario_BAL SolicitudUsuario_BAL__Proyecto = new CLS_SolicitudUsuario_BAL(_ConnectionString);
                // EnviarAmbos records two requests from the same object. Because the object is
                // mutated, after the call the caller's instance holds the Recibidos type and the
                // second generated IdInterno.
                if (EnviarAmbos)
                {
                    /*Guardar Solicitud Emitidos*/
                    SolicitudInfo.IdInterno = Guid.NewGuid().ToString();
                    SolicitudInfo.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos;

                    // With generateSolicitudUsuario set, only the type and identifier are assigned
                    // and nothing is checked or saved.
                    if (!generateSolicitudUsuario)
                    {
                        // A request is saved only when VerificarExistenciaEnBaseLocal reports no
                        // matching one. Otherwise the text held in SolicitudInfo.Mensaje is
                        // appended to the summary in place of a saved line.
                        if (!SolicitudUsuario_BAL__Central.VerificarExistenciaEnBaseLocal(SolicitudInfo))
                        {
                            SolicitudUsuario_BAL__Central.Save(SolicitudInfo);
                            msg += "Solicitud de Emitidos Guardada en el Proyecto Central.\r\n";
                        }
                        else { msg += "Proyecto Central, " + SolicitudInfo.Mensaje + ".\r\n"; }

                        // Clears the Id left by the central step before the project-database check
                        // and save, so the project record is checked and saved with Id zero.
                        SolicitudInfo.Id = 0;

                        if (!SolicitudUsuario_BAL__Proyecto.VerificarExistenciaEnBaseLocal(SolicitudInfo))
                        {
                            SolicitudUsuario_BAL__Proyecto.Save(SolicitudInfo);
                            msg += "Solicitud de Emitidos Guardada en el Proyecto " + SolicitudInfo.NombreProyecto + ".\r\n";
                        }
                        else { msg += "Proyecto " + SolicitudInfo.NombreProyecto + ", " + SolicitudInfo.Mensaje + ".\r\n"; }
                    }

                    /*Controlar proceso y Guardar Solicitud Recibidos*/
                    SolicitudInfo.IdInterno = Guid.NewGuid().ToString();
                    // Second pass for received vouchers, with a fresh internal identifier,
                    // repeating the central-then-project check and save.
                    SolicitudInfo.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;

                    if (!generateSolicitudUsuario)
                    {
                        if (!SolicitudUsuario_BAL__Central.VerificarExistenciaEnBaseLocal(SolicitudInfo))
                        {
                            SolicitudUsuario_BAL__Central.Save(SolicitudInfo);
                            msg += "Solicitud de Recibidos Guardada en el Proyecto Central.\r\n";
                        }
                        else { msg += "Proyecto Central, " + SolicitudInfo.Mensaje + ".\r\n"; }

                        SolicitudInfo.Id = 0;

                        if (!SolicitudUsuario_BAL__Proyecto.VerificarExistenciaEnBaseLocal(SolicitudInfo))
                        {
                            SolicitudUsuario_BAL__Proyecto.Save(SolicitudInfo);
                            msg += "Solicitud de Recibidos Guardada en el Proyecto " + SolicitudInfo.NombreProyecto + ".\r\n";
                        }
                        else { msg += "Proyecto " + SolicitudInfo.NombreProyecto + ", " + SolicitudInfo.Mensaje + ".\r\n"; }
                    }
                }
                else
                {
                    // Single-type path: the caller's IdInterno and TipoComprobante are kept as
                    // they were.
                    if (!generateSolicitudUsuario)
                    {
                        if (!SolicitudUsuario_BAL__Central.VerificarExistenciaEnBaseLocal(SolicitudInfo))
                        {
                            SolicitudUsuario_BAL__Central.Save(SolicitudInfo);
                            msg += "Solicitud Guardada en el Proyecto Central.\r\n";
                        }
                        else { msg += "Proyecto Central, " + SolicitudInfo.Mensaje + ".\r\n"; }

                        SolicitudInfo.Id = 0;

                        if (!SolicitudUsuario_BAL__Proyecto.VerificarExistenciaEnBaseLocal(SolicitudInfo))
                        {
                            SolicitudUsuario_BAL__Proyecto.Save(SolicitudInfo);
                            msg += "Solicitud Guardada en el Proyecto " + SolicitudInfo.NombreProyecto + ".\r\n";
                        }
                        else { msg += "Proyecto " + SolicitudInfo.NombreProyecto + ", " + SolicitudInfo.Mensaje + ".\r\n"; }
                    }
                }

                // Clearing the shared text here also discards lines added by earlier requests of
                // the same list run.
                if (SolicitudInfo.ModoEnvio == CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService) msg = string.Empty;
            }
            catch (Exception ex)
            {
                // Errors are reported and logged but not rethrown, so in a list run the next
                // request is still processed.
                if (SolicitudInfo.ModoEnvio != CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService)
                    this._CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgError = "SendSolicitud: " + ex.Message });
                Log("La solicitud no fuE enviada ocurrió el siguiente conflicto: " + ex.Message);
                Funciones.Log("La solicitud no fuE enviada ocurrió el siguiente conflicto", $"Solicitud_{SolicitudInfo.IdInterno}");
            }
            finally
            {
                // Runs for success and failure alike. When EnviarAmbos is set, IdInterno has been
                // replaced by then, so the closing per-request entry goes to the log named after
                // the last generated identifier.
                Log("==============================[ ENVIO SOLICITUD FINALIZADO ]==============================", false);
                Funciones.Log("==============================[ ENVIO SOLICITUD USUARIO FINALIZADO ]==============================", $"Solicitud_{SolicitudInfo.IdInterno}");
            }
        }

        /// <summary>
        /// Envía la solicitud al SAT
        /// </summary>
        private void SendSolicitud(List<CLS_SolicitudUsuario_Info> SolicitudesInfo, bool EnviarAmbos)
        {
            try
            {
                // Processes every request in order. Its finally block always fires HIDE_LOADING,
                // which is why a callback must exist before this method runs.
                foreach (CLS_SolicitudUsuario_Info SolUsu in SolicitudesInfo)
                {
                    // Overwrites the shared project connection with the one for this request's
                    // project; the single overload below reads it through _ConnectionString.
                    _ConnectionString = CLS_Solicitud_BAL.getConneccion(SolUsu.IdProject);
                    _SolicituSAT = new CLS_Solicitud_BAL(_ConnectionString);
                    // A project without general configuration throws and ends the whole loop, so
                    // later requests are skipped. The summary is not reported, but the loading
                    // indicator is still hidden.
                    CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo(_ConnectionString);
                    if (GeneralConfigInfo == null || GeneralConfigInfo.Id <= 0) { throw new Exception("No se cargo la configuración general"); }
                    _IsDemo = GeneralConfigInfo.EsDemo;
                    // Requests whose project is in demo mode are skipped, and only the WebClient
                    // is replaced.
                    if (!_IsDemo)
                    {
                        SendSolicitud(SolUsu, EnviarAmbos);
                    }
                    else
                    {
                        _WebCliente = new WebClient();
                    }
                    
                }
                // One summary event covers every request in the list, fired only when some outcome
                // text was collected.
                if (!string.IsNullOrWhiteSpace(msg))
                    this._CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SEND_COMPLETED_WITH_MSG", MssgGral = msg });
                // Cleared so the next run does not repeat these lines.
                msg = string.Empty;
            }
            catch (Exception)
            { throw; }
            finally
            { this._CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDE_LOADING" }); }
        }

        /// <summary>
        /// Saves user requests without any UI events, demo check or generateSolicitudUsuario check.
        /// IsCentral chooses which source resolves each request's project connection, and the
        /// shared _ConnectionString and _SolicituSAT are replaced for each request.
        /// </summary>
        public string SendRequest(List<CLS_SolicitudUsuario_Info> userRequests, bool sendBoth = false, bool IsCentral = true)
        {
            string resultMessage = string.Empty;

            try
            {
                foreach (CLS_SolicitudUsuario_Info SolUsu in userRequests)
                {
                    _ConnectionString = (IsCentral) ? CLS_Solicitud_BAL.getConneccion(SolUsu.IdProject) : CLS_Solicitud_BAL.getConneccion(SolUsu.IdProject, CLS_ProjectPermissionFactory_BAL.eSourceData.ABCP);
                    _SolicituSAT = new CLS_Solicitud_BAL(_ConnectionString);
                    // Each request contributes its own block of outcome lines followed by a line
                    // break, in list order.
                    resultMessage += SendRequest(SolUsu, sendBoth) + "\r\n";
                }

                return resultMessage;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        private string SendRequest(CLS_SolicitudUsuario_Info userRequest, bool sendBoth)
        {
            try
            {
                // Unlike SendSolicitud, a validation error propagates to the caller and stops the
                // remaining requests of a list.
                ObjectIsValid(userRequest);
                string resultMessage = string.Empty;

                // Both download flags are forced on, as in SendSolicitud.
                userRequest.Metadatos = true;
                userRequest.CFDI = true;
                CLS_SolicitudUsuario_BAL businessC = new CLS_SolicitudUsuario_BAL(_ConnectionStringCentral);
                CLS_SolicitudUsuario_BAL businessP = new CLS_SolicitudUsuario_BAL(_ConnectionString);

                // Same two-pass scheme as SendSolicitud, but with fixed duplicate messages instead
                // of the request's Mensaje text.
                if (sendBoth)
                {
                    userRequest.IdInterno = Guid.NewGuid().ToString();
                    userRequest.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos;

                    if (!businessC.VerificarExistenciaEnBaseLocal(userRequest))
                    {
                        businessC.Save(userRequest);
                        resultMessage += "Solicitud de emitidos guardada en el proyecto central.\r\n";
                    }
                    else
                    {
                        resultMessage += "Existe una solicitud del mismo rango en el central.\r\n";
                    }

                    // Clears the Id set during the central step before the project-database check
                    // and save.
                    userRequest.Id = 0;

                    if (!businessP.VerificarExistenciaEnBaseLocal(userRequest))
                    {
                        businessP.Save(userRequest);
                        resultMessage += "Solicitud de emitidos guardada en el proyecto.\r\n";
                    }
                    else
                    {
                        resultMessage += "Existe una solicitud del mismo rango en el proyecto.\r\n";
                    }

                    // Second pass for received vouchers, with a new internal identifier.
                    userRequest.IdInterno = Guid.NewGuid().ToString();
                    userRequest.TipoComprobante = CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos;

                    if (!businessC.VerificarExistenciaEnBaseLocal(userRequest))
                    {
                        businessC.Save(userRequest);
                        resultMessage += "Solicitud de recibidos guardada en el proyecto central.\r\n";
                    }
                    else
                    {
                        resultMessage += "Existe una solicitud del mismo rango en el central.\r\n";
                    }

                    userRequest.Id = 0;

                    if (!businessP.VerificarExistenciaEnBaseLocal(userRequest))
                    {
                        businessP.Save(userRequest);
                        resultMessage += "Solicitud de recibidos guardada en el proyecto.\r\n";
                    }
                    else
                    {
                        resultMessage += "Existe una solicitud del mismo rango en el proyecto.\r\n";
                    }
                }
                else
                {

                    // Single-type path keeps the caller's IdInterno and TipoComprobante.
                    if (!businessC.VerificarExistenciaEnBaseLocal(userRequest))
                    {
                        businessC.Save(userRequest);
                        resultMessage += "Solicitud guardada en el proyecto central.\r\n";
                    }
                    else
                    {
                        resultMessage += "Existe una solicitud del mismo rango en el central.\r\n";
                    }

                    userRequest.Id = 0;

                    if (!businessP.VerificarExistenciaEnBaseLocal(userRequest))
                    {
                        businessP.Save(userRequest);
                        resultMessage += "Solicitud guardada en el proyecto.\r\n";
                    }
                    else
                    {
                        resultMessage += "Existe una solicitud del mismo rango en el proyecto.\r\n";
                    }
                }
                // One line per database, or two per database with sendBoth, each stating whether
                // the request was saved or a request for the same range already existed.
                return resultMessage;
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Valida que la información de la entidad Solicitud
        /// </summary>
        /// <param name="Solicitud">Información de la solicitud</param>
        public void ObjectIsValid(CLS_SolicitudUsuario_Info Solicitud)
        {
            // Checks run in this order and the first failure throws: null request, unset start or
            // end date, start after end, blank IdInterno, then a start date before the fixed
            // minimum. For example, a request with both dates unset and no IdInterno reports only
            // the date error.
            DateTime MinDate = new DateTime(2017, 1, 1);
            if (Solicitud == null) { throw new Exception("Solicitud invalida"); }
            if (Solicitud.FechaInicial == DateTime.MinValue || Solicitud.FechaFinal == DateTime.MinValue)
            { throw new Exception("La fecha inicial o final no son validos"); }
            else if (Solicitud.FechaInicial > Solicitud.FechaFinal)
            { throw new Exception("La fecha inicial no puede ser mayor a la fecha final."); }
            else if (string.IsNullOrWhiteSpace(Solicitud.IdInterno))
            { throw new Exception("Solicitud sin IdInterno"); }
            else if (Solicitud.FechaInicial < MinDate)
            { throw new Exception("La fecha del repaso no debe ser menor al 2017"); }
        }

        /// <summary>
        /// Conecta con el Servico del SAT para Verificar la existencia de la solicitud y verificar por IdSolicitudSAT
        /// </summary>
        /// <param name="SolicitudInfo"></param>
        /// <returns></returns>
        public int GetTotalCFDIs(CLS_SolicitudUsuario_Info SolicitudInfo)
        {
            try
            {
                // Needs company info with a positive Id and an Rfc, which only the
                // connection-string constructor or the date-based IsValidDate provide.
                if (this._CompaniaInfo == null || this._CompaniaInfo.Id <= 0 || string.IsNullOrWhiteSpace(this._CompaniaInfo.Rfc))
                { throw new Exception("No se cargó correctamente los datos de la empresa."); }

                // The "s" format round trip drops fractional seconds, so a start of 10:15:30.750
                // is sent as 10:15:30. Only Emitidos sets the issuer RFC and only Recibidos sets
                // the receiver RFC; any other type leaves both blank.
                this._SATWSSolicitudInfo = new CLS_SolicitudInfo
                {

                    FechaSolicitud = DateTime.Now,
                    FechaInicial = Convert.ToDateTime(SolicitudInfo.FechaInicial.ToString("s")),
                    FechaFinal = Convert.ToDateTime(SolicitudInfo.FechaFinal.ToString("s")),
                    RFCSolicitante = this._CompaniaInfo.Rfc,
                    RFCEmisor = (SolicitudInfo.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos) ? this._CompaniaInfo.Rfc : "",
                    RFCReceptor = (SolicitudInfo.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos) ? this._CompaniaInfo.Rfc : "",
                };

                // Uses the ConnectionString property, which is backed by the data-access object.
                CLS_AnalisisMetadatos bs = new CLS_AnalisisMetadatos("") { ConnectionString = ConnectionString };
                bs.ExecEnviarSolicitud(this._SATWSSolicitudInfo);

                // A missing status code throws the service message. A status containing 5003 is
                // reported as exceeding _LimiteCFDIsMetadatos so the user narrows the date range.
                if (this._SATWSSolicitudInfo.CodEstatus == null)
                { throw new Exception(this._SATWSSolicitudInfo.Mensaje); }
                else if (this._SATWSSolicitudInfo.CodEstatus.Contains("5003"))
                { throw new Exception(string.Format("La solicitud excede el limite de [{0}] comprobantes. Reduzca el rango de fechas.", _LimiteCFDIsMetadatos)); }

                // Returns the voucher count from the verification, or -1 when the verification
                // returns nothing.
                this._VerificacionInfo = bs.ExecVerificarSolicitud(this._SATWSSolicitudInfo);
                if (this._VerificacionInfo != null)
                { return this._VerificacionInfo.NumeroCFDIs; }
                return -1;
            }
            catch (Exception ex)
            {
                throw new Exception("GetTotalCFDIs: " + ex.Message);
            }
        }

        /// <summary>
        /// Carga los archivos de metadatos a 
        /// </summary>
        /// <param name="PathFiles">Ruta de los archivos de metadatos</param>
        /// <returns></returns>
        public DataTable LoadFiles(string PathFiles, int ProjectId = 0)
        {
            try
            {
                // One parser is reused for every file; FileToTable2 turns each file into a table.
                CLS_AnalisisMetadatos ba_MetadatosSAT = new CLS_AnalisisMetadatos("") { ConnectionString = ConnectionString };
                DataTable dtMetadata = null;

                // Only .txt files directly inside PathFiles are read; subfolders are not searched.
                foreach (string fileMetadataSAT in Directory.GetFiles(PathFiles, "*.txt"))
                {
                    // The test is case-sensitive and applies to the whole path, so a folder name
                    // containing "tercero" excludes every file in it.
                    if (!fileMetadataSAT.Contains("tercero"))//Validar que no es un archivo generico.
                    {
                        Funciones.Log("File: " + fileMetadataSAT, $"DescargarMetadatos_{ProjectId}");
                        // The first file's table becomes the result, and the tables of later files
                        // are merged into it, so all files must produce compatible columns.
                        if (dtMetadata == null) { dtMetadata = ba_MetadatosSAT.FileToTable2(fileMetadataSAT); }
                        else { dtMetadata.Merge(ba_MetadatosSAT.FileToTable2(fileMetadataSAT)); }
                    }
                }
                // Returns null when no matching file is found.
                return dtMetadata;
            }
            catch (Exception ex) { throw new Exception("LoadFiles: " + ex.Message); }
        }

        /// <summary>
        /// Abre un archivo a tabla y valida la existencia (NO SE UTILIZA)
        /// </summary>
        /// <param name="path">Ruta en donde se encuentra el archivo</param>
        /// <returns></returns>
        private DataTable LoadFile(string path)
        {
            DataTable dtMetadataSAT = new DataTable();
            // A new table has no columns, so the metadata structure is always added here and the
            // index-based writes below depend on its column order.
            if (dtMetadataSAT.Columns.Count < 1)
            { CargarEstructuraTabla(dtMetadataSAT); }

            //Validacion de que si exista el formato de salto de linea del Se esperaba
            string contenido = File.ReadAllText(path);
            // When the file uses CRLF, any line feed not preceded by a carriage return is removed
            // and the file is rewritten in place, joining records that were broken by stray line
            // feeds.
            if (contenido.Contains("\r\n"))
                File.WriteAllText(path, System.Text.RegularExpressions.Regex.Replace(contenido, @"(?<!\r)\n", ""));
            using (StreamReader archivo = new StreamReader(path))
            {

            DataRow dRow;
            string renglon = string.Empty;
            string[] datos;
            DateTime date = new DateTime(1900, 01, 01, 0, 0, 0);
            int c = 1;

            //Se esperaba que el archivo venga con encabezado asi que empieza desde el 1
            archivo.ReadLine();
            // The first line is read and discarded as the header.
            while ((renglon = archivo.ReadLine()) != null)
            {
                datos = renglon.Split('~');
                // Lines without exactly 12 tilde-separated fields are skipped without notice.
                if (datos.Length == 12)
                {
                    //Indica que el documento es correcto y se procede a insertar en la tabla
                    dRow = dtMetadataSAT.NewRow();
                    // Column 0 holds a running number starting at 1; field k is stored in column
                    // k+1. Blank fields stay DBNull.
                    dRow[0] = c++;//Incremental
                    if (datos[0] != null && !string.IsNullOrEmpty(datos[0].ToString().Trim())) { dRow[1] = datos[0].ToString(); }
                    if (datos[1] != null && !string.IsNullOrEmpty(datos[1].ToString().Trim())) { dRow[2] = datos[1].ToString(); }
                    if (datos[2] != null && !string.IsNullOrEmpty(datos[2].ToString().Trim())) { dRow[3] = datos[2].ToString(); }
                    if (datos[3] != null && !string.IsNullOrEmpty(datos[3].ToString().Trim())) { dRow[4] = datos[3].ToString(); }
                    if (datos[4] != null && !string.IsNullOrEmpty(datos[4].ToString().Trim())) { dRow[5] = datos[4].ToString(); }
                    if (datos[5] != null && !string.IsNullOrEmpty(datos[5].ToString().Trim())) { dRow[6] = datos[5].ToString(); }
                    // Dates and the amount are parsed with the current culture, and a value that
                    // cannot be parsed throws out of the method.
                    if (datos[6] != null && !string.IsNullOrEmpty(datos[6].ToString().Trim())) { dRow[7] = Convert.ToDateTime(datos[6].ToString()); }
                    if (datos[7] != null && !string.IsNullOrEmpty(datos[7].ToString().Trim())) { dRow[8] = Convert.ToDateTime(datos[7].ToString()); }
                    if (datos[8] != null && !string.IsNullOrEmpty(datos[8].ToString().Trim())) { dRow[9] = Convert.ToDouble(datos[8].ToString()); }
                    if (datos[9] != null && !string.IsNullOrEmpty(datos[9].ToString().Trim())) { dRow[10] = datos[9].ToString(); }
                    if (datos[10] != null && !string.IsNullOrEmpty(datos[10].ToString().Trim())) { dRow[11] = datos[10].ToString(); }
                    // A cancellation date earlier than the method's floor date is replaced by that
                    // floor date.
                    if (datos[11] != null && !string.IsNullOrWhiteSpace(datos[11].ToString()) && !string.IsNullOrEmpty(datos[11].ToString().Trim()) && Convert.ToDateTime(datos[11].ToString()) > DateTime.MinValue) { dRow[12] = Convert.ToDateTime(datos[11].ToString()) > date ? Convert.ToDateTime(datos[11].ToString()) : date; }
                    dtMetadataSAT.Rows.Add(dRow);
                }
            }
            }
            return dtMetadataSAT;
        }

        /// <summary>
        /// Carga la estructura para la tabla de metadatos
        /// </summary>
        /// <param name="Table"></param>
        public void CargarEstructuraTabla(DataTable Table)
        {
            // Adds only the columns that are missing, so it can be called on a table that already
            // has some of them. On an empty table the columns come out in the order LoadFile
            // writes by index.
            if (!Table.Columns.Contains("NUM_DOC")) { Table.Columns.Add("NUM_DOC", typeof(int)); }
            if (!Table.Columns.Contains("UUID")) { Table.Columns.Add("UUID", typeof(string)); }
            if (!Table.Columns.Contains("RFCEmisor")) { Table.Columns.Add("RFCEmisor", typeof(string)); }
            if (!Table.Columns.Contains("NombreEmisor")) { Table.Columns.Add("NombreEmisor", typeof(string)); }
            if (!Table.Columns.Contains("RfcReceptor")) { Table.Columns.Add("RfcReceptor", typeof(string)); }
            if (!Table.Columns.Contains("NombreReceptor")) { Table.Columns.Add("NombreReceptor", typeof(string)); }
            if (!Table.Columns.Contains("RfcPac")) { Table.Columns.Add("RfcPac", typeof(string)); }
            if (!Table.Columns.Contains("FechaEmision")) { Table.Columns.Add("FechaEmision", typeof(DateTime)); }
            if (!Table.Columns.Contains("FechaCertificacionSat")) { Table.Columns.Add("FechaCertificacionSat", typeof(DateTime)); }
            if (!Table.Columns.Contains("Monto")) { Table.Columns.Add("Monto", typeof(double)); }
            if (!Table.Columns.Contains("EfectoComprobante")) { Table.Columns.Add("EfectoComprobante", typeof(string)); }
            if (!Table.Columns.Contains("Estatus")) { Table.Columns.Add("Estatus", typeof(string)); }
            if (!Table.Columns.Contains("FechaCancelacion")) { Table.Columns.Add("FechaCancelacion", typeof(DateTime)); }
        }

        /// <summary>
        /// Messages logged through this overload also become the Server Zero feedback text.
        /// </summary>
        private void Log(string msg) { Log(msg, true); }
        private void Log(string msg, bool IsFeedBack)
        {
            try
            {
                // Nothing is written when log saving is off, and in that case the feedback text is
                // not updated either.
                if (!Convert.ToBoolean(Settings.Default.SaveLogFiles)) { return; }

                var dateTimeNow = Funciones.GetDateTimeNow();
                if (IsFeedBack) { this._ServerZeroFeedBack = msg.Trim(); }

                // Logs go under ServiceLog\SATProcessTMP inside ExecutionPath; the folder is
                // created when missing.
                string folder = Path.Combine(this.ExecutionPath, "ServiceLog", "SATProcessTMP");
                if (!Directory.Exists(folder)) { Directory.CreateDirectory(folder); }

                // One file per day, named with the current date from Funciones.GetDateTimeNow.
                // Each line is prefixed with a millisecond timestamp, and write errors go only to
                // the console.
                string LOG_File = Path.Combine(folder, string.Format("LOG_ANDC_{0}.txt", dateTimeNow.ToString("yyyyMMdd")));
                string LOG_Line = string.Format("{0} - {1}{2}",
                    dateTimeNow.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(LOG_File, LOG_Line);
            }
            catch (Exception ex) { Console.WriteLine("LOG: " + ex.Message); }
        }

        #endregion

        #region "Extracciones"

        /// <summary>
        /// Obtiene le paquete de los metadatos.
        /// </summary>
        /// <param name="solicitudSAT">Información de la solicitud en el Servicio Web del SAT</param>
        /// <param name="iVerificacion">Información de los paqutes para descargar</param>
        /// <returns>Ruta del paquete</returns>
        public string DownloadPackage(CLS_SolicitudInfo solicitudSAT, CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                // Requires at least one package; a null package list also ends up as an exception
                // with the DownloadPackage prefix.
                if (iVerificacion == null || iVerificacion.Paquetes.Count <= 0)
                { throw new Exception("Se esperaba la información de los paquetes a descargar"); }

                // Needs the general configuration of the project connection for the download
                // folder.
                CLS_GeneralConfig_Info generalConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo(_ConnectionString);
                if (generalConfigInfo == null) { throw new Exception("No existe una configuración general"); }

                string folderPackage = string.Empty;
                // A DownloadZipPath without a root is taken relative to ExecutionPath. For
                // example, "Descargas" becomes ExecutionPath\Descargas\Metadatos, while an
                // absolute path gets only "\Metadatos" appended.
                if (string.IsNullOrWhiteSpace(Path.GetPathRoot(generalConfigInfo.DownloadZipPath)))
                { folderPackage = Path.Combine(ExecutionPath, generalConfigInfo.DownloadZipPath, "Metadatos"); }
                else { folderPackage = Path.Combine(generalConfigInfo.DownloadZipPath, "Metadatos"); }
                // Prints the folder plus the package id in lower case, cut to at most 36
                // characters.
                if (!string.IsNullOrWhiteSpace(iVerificacion.Paquetes[0].IdPaquete) && iVerificacion.Paquetes[0].IdPaquete.Length > 0)
                {
                    Console.WriteLine("Ruta de descarga: " + Path.Combine(folderPackage, iVerificacion.Paquetes[0].IdPaquete.ToLower().Substring(0, Math.Min(36, iVerificacion.Paquetes[0].IdPaquete.Length)))); // Se nota la ruta de descarga
                }

                string resultMessage = string.Empty;
                // The certificate is looked up by the request's project, and only the first
                // package of the verification is downloaded.
                IDescarga descarga = new CLS_SATWS_Peticiones(new CLS_Certificate_BAL().GetByConnection(_ConnectionString, solicitudSAT.ProjectId)).DownloadFromSWSATOneByOne(solicitudSAT, folderPackage, ref resultMessage,
                    iVerificacion.Paquetes[0]);
                // Any text returned in resultMessage is treated as an error, so nothing is saved
                // or extracted in that case.
                if (!string.IsNullOrEmpty(resultMessage)) { throw new Exception(resultMessage); }

                // A null download result leads to a null info object, which is passed to Save as
                // it is.
                CLS_DescargaInfo descargaInfo = descarga == null ? null : new CLS_DescargaInfo(descarga);

                CLS_Descarga_BAL bs = new CLS_Descarga_BAL(_ConnectionString) { ConnectionString = _ConnectionString };
                bs.Save(descargaInfo);

                // The zip is extracted into its own folder. When no download info exists, only a
                // log line is written.
                if (descargaInfo != null) { ExtractFiles(descargaInfo.RutaZip, descargaInfo.NombreZip); }
                else { Log("La descarga no devolvió ningún valor."); }

                return descargaInfo.RutaZip;
            }
            catch (Exception ex)
            {
                throw new Exception("DownloadPackage: " + ex.Message);
            }
        }

        /// <summary>
        /// The parameter named Path hides System.IO.Path inside this method, so Path here is the
        /// zip file path string.
        /// </summary>
        public void ExtractFiles(string Path, string FileName)
        {
            try
            {
                // Every occurrence of FileName is removed from the path. For example, "C:\z\a.zip"
                // with "a.zip" gives "C:\z\".
                string FolderName = Path.Replace(FileName, "");

                if (!Directory.Exists(FolderName)) { Directory.CreateDirectory(FolderName); }

                // Existing files in the folder are overwritten without prompting.
                using (ZipFile zip = ZipFile.Read(Path))
                {
                    zip.ExtractAll(FolderName, ExtractExistingFileAction.OverwriteSilently);
                    zip.Dispose();
                }


            }
            catch (Exception ex) { throw new Exception("ExtractFiles: " + ex.Message); }
        }

        public List<CLS_SolicitudInfo> GetSolicitudesSAT(CLS_SolicitudUsuario_Info SolicitudUsuario, List<Rango> rangoFechas)
        {
            try
            {
                List<CLS_SolicitudInfo> SatRequests = new List<CLS_SolicitudInfo>();

                // Company info must already be loaded, as in GetTotalCFDIs.
                if (this._CompaniaInfo == null || this._CompaniaInfo.Id <= 0 || string.IsNullOrWhiteSpace(this._CompaniaInfo.Rfc))
                { throw new Exception("No se cargó correctamente los datos de la empresa."); }

                // Produces one SAT request per range, in range order, all linked to the same user
                // request.
                foreach (Rango fechas in rangoFechas) { SatRequests.Add(this.BuildSolicitudSAT(fechas, SolicitudUsuario, this._CompaniaInfo.Rfc)); }
                return SatRequests;
            }
            catch (Exception ex)
            { throw new Exception("GetSolicitudesSAT: " + ex.Message); }
        }

        private CLS_SolicitudInfo BuildSolicitudSAT(Rango rangoFecha, CLS_SolicitudUsuario_Info SolicitudUsuario, string CompanyRFC)
        {
            try
            {
                CLS_GeneralConfig_Info codigosSat = new CLS_GeneralConfig_Info();
                // The general configuration is reread through the ConnectionString property for
                // every range, and its auto-import flags are copied into the request.
                _GralConfigBAL = new CLS_GeneralConfig_BAL(this.ConnectionString);
                codigosSat = _GralConfigBAL.GetGeneralConfigInfo(this.ConnectionString);
                // Each request starts with status Nueva and type CFDI. The dates are trimmed to
                // whole seconds through the "s" format, and the RFC fields are set by voucher type
                // as in GetTotalCFDIs. Padre stays empty because these requests are not the result
                // of a split.
                return new CLS_SolicitudInfo
                {
                    IdSolicitudUsuario = SolicitudUsuario.IdInterno,

                    //Datos de control de la solicitud por parte del cliente (AditaNet)
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = Convert.ToDateTime(rangoFecha.Inicial.ToString("s")),
                    FechaFinal = Convert.ToDateTime(rangoFecha.Final.ToString("s")),
                    RFCSolicitante = CompanyRFC,
                    RFCEmisor = (SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos) ? CompanyRFC : "",
                    RFCReceptor = (SolicitudUsuario.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos) ? CompanyRFC : "",
                    EstatusAuditaNET = SolicitudSAT.Status.Nueva,
                    TipoSolicitud = "CFDI",
                    ImportClients = codigosSat.AutoImmportClient,
                    ImportEmployes = codigosSat.AutoImmportTrabajador,
                    ImportProducts = codigosSat.AutoImmportProduct,
                    ImportSuppliers = codigosSat.AutoImmportSupplier,
                    ImportEmployesProduct = codigosSat.AutoImportTrabajadorProduct,
                    ImportSuplierProduct = codigosSat.AutoImportSupplierProduct,

                    //Datos para enlazar solicitudes divididas
                    Padre = string.Empty
                };


            }
            catch (Exception ex)
            { throw new Exception("BuildSolicitudSAT: " + ex.Message); }
        }

        private List<CLS_controlsolicitudInfo> BuildControlSolicitudInfo(List<CLS_SolicitudInfo> solicitudInfo)
        {
            try
            {
                List<CLS_controlsolicitudInfo> cListControlInfo = new List<CLS_controlsolicitudInfo>();

                foreach (CLS_SolicitudInfo item in solicitudInfo)
                {
                    // One control entry per request, all marked as a new request sent once with a
                    // fixed result and code. Fecha is today's date at midnight, through a string
                    // round trip.
                    CLS_controlsolicitudInfo cntrInfo = new CLS_controlsolicitudInfo()
                    {
                        IdSolicitudUsuario = item.IdSolicitudUsuario,
                        EstatusA = SolicitudSAT.Status.Nueva,
                        EstatusN = SolicitudSAT.Status.Nueva,
                        Accion = Acciones.Enviar,
                        Fecha = Convert.ToDateTime(DateTime.Now.ToString("yyyy-MM-dd")),
                        Resultado = "OK",
                        Codigo = "5000",
                        Mensaje = "",
                        EnCola = 0,
                        Intentos = 1,
                    };

                    cListControlInfo.Add(cntrInfo);
                }

                return cListControlInfo;
            }
            catch (Exception ex)
            { throw new Exception("BuildControlSolicitud: " + ex.Message); }
        }

        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo, ref int Id, ref string Estatus, ref string IdSolicitudSAT, string ConnectionString = "")
        {
            try
            {
                // The project's own connection string feeds the request service; when no project
                // is found, a null string is passed.
                Project _project = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(SATWSSolicitudInfo.ProjectId, "");
                _RequestService = new CLS_RequestService(_project?.EstuderConnectionString);

                // The dates go out in "s" format along with the RFCs and request type, the same
                // fields that identify a request elsewhere in this class.
                Dictionary<string, string> Params = new Dictionary<string, string>{
                     { "InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("s") },
                    { "FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("s")  },
                    { "RFCRequest", SATWSSolicitudInfo.RFCSolicitante },
                    { "RFCSender", SATWSSolicitudInfo.RFCEmisor },
                    { "RFCReceiver", SATWSSolicitudInfo.RFCReceptor },
                    { "RequestType", SATWSSolicitudInfo.TipoSolicitud }
                };

                // Builds the "Solicitud" XML call for the project, sends it and reads the
                // attributes of the answer.
                XDocument xmlDoc = _RequestService.CreateXML_Call("Solicitud", Params, SATWSSolicitudInfo.ProjectId);
                XDocument mssg = _RequestService.GetRequestSAT(xmlDoc);

                // Each caret-separated string is split into the element path of the answer to
                // read.
                string result = _RequestService.GetValueAttrib(mssg, "Response^Answer^Result^Value".Split('^'));
                string message = _RequestService.GetValueAttrib(mssg, "Response^Answer^Result^Message".Split('^'));
                string error = _RequestService.GetValueAttrib(mssg, "Response^Answer^Result^Comments".Split('^'));

                // Non-empty Comments are treated as an error from the service and thrown.
                if (!string.IsNullOrEmpty(error)) { throw new Exception(error); }

                // A positive Result means the request already exists on the server; its Id, SAT
                // status and SAT request id are returned through the ref parameters. A null Result
                // converts to 0 and counts as not found, while non-numeric text throws.
                if (Convert.ToInt32(result) > 0)
                {
                    Id = Convert.ToInt32(result);
                    Estatus = _RequestService.GetValueAttrib(mssg, "Response^Entities^Entity^StatusSAT".Split('^'));
                    IdSolicitudSAT = _RequestService.GetValueAttrib(mssg, "Response^Entities^Entity^IdRequestSAT".Split('^'));
                    return true;
                }
                else { return false; }
            }
            catch (Exception)
            { throw; }
        }

        /// <summary>
        /// Generar las solicitudes, dividendo la solicitud original y valida que se cuenten con las fechas para generar la solicitud en caso de que no las haya realiza los ajustes
        /// </summary>
        /// <param name="Solicitud">Informacion de la solicitud.</param>
        /// <param name="Metadatos">TAbla que contiene la información.</param>
        /// <returns></returns>
        public List<CLS_EnvioSolicitudUsuario.Rango> GenerarRangosFechas(CLS_SolicitudUsuario_Info Solicitud, DataTable Metadatos)
        {
            // Walks the request's days in order, adding each day's count from Metadatos, and
            // closes the current range when the total reaches _LimiteCFDIsSAT. For example, with
            // the limit at 200000 and days A=120000, B=90000 and C=50000, day B pushes the total
            // to 210000, so range 1 covers A with 120000 and range 2 covers B to C with 140000.
            try
            {
                DateTime FechaInicial = Solicitud.FechaInicial;
                DateTime FechaFinal = Solicitud.FechaFinal;
                // Days come from the request's own start and end dates.
                List<CLS_SatCfdiDiarioInfo> cfdiDiario = CLS_SatCfdiDiario_BAL.GetDaysFromRank(FechaInicial, FechaFinal);

                List<Rango> rangos = new List<Rango>();

                // IdFecha numbers the ranges. A range is added to the list the first time its id
                // is seen, and the list keeps a reference to it, so later changes to rango still
                // reach the entry in the list.
                int IdFecha = 1;
                DateTime fechaFinalTMP = DateTime.MinValue;
                int Count = 0;
                int ExistEnBD = 0;
                Rango rango = new Rango() { Id = IdFecha };

                // Each iteration treats one day as spanning from midnight to 23:59:59.
                for (int i = 0; i <= cfdiDiario.Count - 1; i++)
                {
                    FechaInicial = cfdiDiario[i].Fecha;
                    FechaFinal = cfdiDiario[i].Fecha.AddDays(1).AddSeconds(-1);
                    // End of the previous day, used as the closing point when this day pushes the
                    // total over the limit.
                    fechaFinalTMP = FechaFinal.AddDays(-1);
                    // Metadatos must have Fecha and Cantidad columns. The date goes into the
                    // filter in current-culture format, and only the first matching row is used; a
                    // day with no row counts as zero.
                    string filter = string.Format("Fecha = '{0}'", FechaInicial);//No se ocupa la hora, 
                    DataRow[] foundCount = Metadatos.Select(filter);
                    int Cantidad = foundCount.Length == 0 ? 0 : Convert.ToInt32(foundCount[0]["Cantidad"]);
                    Count = Count + Cantidad;
                    // Extends the open range to the end of the current day.
                    rango.Final = FechaFinal;

                    //Clonar estructura de carga
                    if (Count >= _LimiteCFDIsSAT)
                    {
                        // The day that reached the limit is left out of the range being closed,
                        // which now ends at the end of the previous day.
                        rango.Final = fechaFinalTMP;

                        IdFecha++;
                        // IsValidDate may move rango.Final further back and returns the number of
                        // days moved, as zero or a negative number.
                        ExistEnBD = IsValidDate(rango, Solicitud);

                        // When nothing was moved, the new range starts at the day that reached the
                        // limit.
                        if (ExistEnBD == 0) { rango = new Rango() { Id = IdFecha, Inicial = FechaInicial }; }
                        else
                        {
                            // When the closed range was shortened by n days, the loop index goes
                            // back n days and the new range starts n days earlier, so those days
                            // are walked again.
                            i = i + ExistEnBD;
                            if (i < 0)  { throw new Exception("La fecha no puede ser procesada"); }
                            rango = new Rango() { Id = IdFecha, Inicial = FechaInicial.AddDays(ExistEnBD) };
                        }
                        // The new range's total restarts at the current day's count.
                        Count = Cantidad;
                    }
                    // The open range's total is refreshed after every day.
                    rango.TotalComprobantes = Count;
                    //Buscar
                    if (rangos.Find((a) => a.Id == IdFecha) == null)
                    {
                        // Runs only when a range is added for the first time. Its start is set
                        // from the current day shifted by ExistEnBD, which is then reset.
                        rango.Inicial = FechaInicial.AddDays(ExistEnBD);      //Cambiar la Fecha+hora inicial
                        rangos.Add(rango);
                        ExistEnBD = 0;
                    }
                }
                // An empty day list leaves no range, so the access to the last range throws and is
                // reported with the GenerarSolicitudesSAT prefix.
                DateTime Fin = rangos[rangos.Count - 1].Final;
                // A last range without an end date gets the request's end date.
                if (rangos[rangos.Count - 1].Final == DateTime.MinValue) { rangos[rangos.Count - 1].Final = Solicitud.FechaFinal; }
                return rangos;
            }
            catch (Exception ex)
            { throw new Exception("GenerarSolicitudesSAT: " + ex.Message); }
        }

        #region "Divición de Solicitudes"

        public int IsValidDate(Rango rango, CLS_SolicitudUsuario_Info solicitud)
        {
            /*Especificacion: el valor regresado es cuando fue necesario ...
            * 0 que no se cambio ninguna fecha inicial o final
            * -n que fue necesario ajustar la fecha final (Fecha disponible en el documentacion de integración sección 5.2) 
             */
            int result = 0;
            // Returns 0 when the range is free, or minus the number of days its end had to be
            // moved back. rango.Final is changed in place, and company info must already be
            // loaded.
            string idSolicitudSAT = string.Empty;
            string statusSAT = string.Empty;
            int Id = 0;

            //Validar que la fecha final no sea menor que la inicial
            if (rango.Final < rango.Inicial) { throw new Exception("El rango de fechas no valido. La fecha final es menor a la fecha inicial."); }

            //Creando la solicitud a evaluar
            CLS_SolicitudInfo InfoSAT = new CLS_SolicitudInfo()
            {
                FechaInicial = rango.Inicial,
                FechaFinal = rango.Final,
                TipoSolicitud = solicitud.TipoSolicitud,
                RFCSolicitante = _CompaniaInfo.Rfc,
                ProjectId = solicitud.IdProject
            };
            // Only Emitidos and Recibidos set an RFC; any other type checks the range with neither
            // issuer nor receiver set.
            switch (solicitud.TipoComprobante)
            {
                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                    InfoSAT.RFCEmisor = _CompaniaInfo.Rfc;
                    break;
                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                    InfoSAT.RFCReceptor = _CompaniaInfo.Rfc;
                    break;
            }

            // Uses the shared project connection, the one last set by a constructor or a list
            // send.
            CLS_Solicitud_BAL SATBusiness = new CLS_Solicitud_BAL(_ConnectionString);

            //Validar si existe en base de datos
            Log("Verificando existencia de solicitud en base de datos local...");
            bool ExisteServidor = true;
            // The local database is checked first; the remote service is asked only when no local
            // request is found.
            result = SATBusiness.SolicitudExist(InfoSAT);

            //Validar si existe en el servidor del SAT
            Log("Verificando existencia de solicitud en base de datos central...");
            if (result == 0) { ExisteServidor = !ExistRequestOnServer(InfoSAT, ref Id, ref statusSAT, ref idSolicitudSAT); }
            else { ExisteServidor = false; }
            // A range found locally or on the server gets its end moved back one day and is
            // checked again. The recursion stops at the first free range or throws once the end
            // falls before the start.
            if (!ExisteServidor)
            {
                result = -1;
                rango.Final = rango.Final.AddDays(result);
                result += IsValidDate(rango, solicitud);
            }
            // For example, a local hit, then a server hit, then a free range returns -2 with Final
            // moved back two days.
            return result;
        }

        /// <summary>
        /// Checks a single range and records the outcome in SolDiv. It returns true only when
        /// neither the local database nor the server holds a matching request, and it does not
        /// shorten the range.
        /// </summary>
        public bool IsValidDate(DateTime FechaInicial, DateTime FechaFinal, CLS_SolicitudUsuario_Info solicitud, string ConnectionString, CLS_SolicitudesDivididasInfo SolDiv)
        {
            /*Especificacion: el valor regresado es cuando fue necesario ...
            * 0 que no se cambio ninguna fecha inicial o final
            * -n que fue necesario ajustar la fecha final (Fecha disponible en el documentacion de integración sección 5.2) 
             */
            int result = 0;
            string idSolicitudSAT = string.Empty;
            string statusSAT = string.Empty;
            int Id = 0;

            //Validar que la fecha final no sea menor que la inicial
            if (FechaFinal < FechaInicial) { throw new Exception("El rango de fechas no valido. La fecha final es menor a la fecha inicial."); }

            // Retries the company lookup until it yields an object, waiting five seconds after
            // each exception, and stores the result in the shared _CompaniaInfo.
            while (true)
            {
                try
                {
                    _CompaniaInfo = new CLS_CompaniaBAL() { ConnectionString = ConnectionString }.GetCompaniaInfo();
                    if (_CompaniaInfo != null)
                    { break; }
                }
                catch (Exception)
                { Thread.Sleep(5000); }
            }

            //Creando la solicitud a evaluar
            CLS_SolicitudInfo InfoSAT = new CLS_SolicitudInfo()
            {
                FechaInicial = FechaInicial,
                FechaFinal = FechaFinal,
                TipoSolicitud = solicitud.TipoSolicitud,
                RFCSolicitante = _CompaniaInfo.Rfc,
                ProjectId = solicitud.IdProject
            };

            // Unlike the Rango overload, the user request id is attached to the request being
            // checked.
            InfoSAT.IdSolicitudUsuario = solicitud.IdInterno;
            switch (solicitud.TipoComprobante)
            {
                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                    InfoSAT.RFCEmisor = _CompaniaInfo.Rfc;
                    break;
                case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                    InfoSAT.RFCReceptor = _CompaniaInfo.Rfc;
                    break;
            }
            CLS_Solicitud_BAL SATBusiness = new CLS_Solicitud_BAL(ConnectionString);
            // SolDiv always receives the checked range and the user request id, whatever the
            // result.
            SolDiv.FechaInicial = FechaInicial;
            SolDiv.FechaFinal = FechaFinal;
            SolDiv.IdSolicitudUsuario = solicitud.IdInterno;
            //Validar si existe en base de datos
            Log("Verificando existencia de solicitud en base de datos local...");
            // A positive count of local matches marks the range as present in the database.
            result = SATBusiness.SolicitudExist(InfoSAT);
            if (result > 0)
            {
                SolDiv.ExisteEnBD = true;
            }
            //Validar si existe en el servidor del SAT
            Log("Verificando existencia de solicitud en base de datos central...");
            // The server is queried even when a local match was already found.
            if (ExistRequestOnServer(InfoSAT, ref Id, ref statusSAT, ref idSolicitudSAT, ""))
            {
                SolDiv.ExisteEnServer = true;
            }
            // ExisteEnBD and ExisteEnServer are only ever set to true here, so flags already true
            // in the SolDiv passed in stay true and make the range invalid.
            if (!SolDiv.ExisteEnBD && !SolDiv.ExisteEnServer)
            {
                SolDiv.FechaValida = true;
                return true;
            }
            else
            {
                return false;
            }
        }
        #endregion
        #endregion
        #region "Métodos con base de datos"
        #region "SatCfdiDiario"
        public void SaveCfdiDiario(DataTable MetadataSAT, CLS_SolicitudUsuario_Info Solicitud)
        {
            try
            {
                // A null table throws; an empty table still saves a zero count for every day.
                if (MetadataSAT == null) { throw new Exception("No se encontraron registros."); }
                // One entry is built for every day of the request's range.
                List<CLS_SatCfdiDiarioInfo> lCfdiDiario = CLS_SatCfdiDiario_BAL.GetDaysFromRank(Solicitud.FechaInicial, Solicitud.FechaFinal); //CFDIs por día
                CLS_SatCfdiDiario_BAL bs_Diario = new CLS_SatCfdiDiario_BAL(_ConnectionString);

                // The company RFC used in the filters is read from the project database on each
                // call.
                CLS_CompaniaInfo _company = new CLS_CompaniaBAL() { ConnectionString = _ConnectionString }.GetCompaniaInfo();
                // Sets the MasQuinientos flags on the day entries before they are saved.
                ValidateMoreThan500(MetadataSAT, lCfdiDiario, Solicitud.TipoComprobante, _company.Rfc);

                foreach (CLS_SatCfdiDiarioInfo day in lCfdiDiario)
                {
                    string filter = string.Empty;
                    DateTime Fechainicio = day.Fecha;
                    DateTime FechaFinal = day.Fecha.AddDays(1).AddSeconds(-1);
                    // Issued vouchers match the company as issuer. Received vouchers match it as
                    // receiver but exclude those it also issued, so invoices the company issued to
                    // itself count only as issued. Any other type throws.
                    switch (Solicitud.TipoComprobante)
                    {
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                            filter = string.Format("FechaEmision >= '{0}' AND FechaEmision <= '{1}' AND RFCEmisor = '{2}'", Fechainicio, FechaFinal, _company.Rfc);
                            day.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            break;
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                            day.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            filter = string.Format("FechaEmision >= '{0}' AND FechaEmision <= '{1}' AND RFCReceptor = '{2}' AND RFCEmisor <> '{3}'", Fechainicio, FechaFinal, _company.Rfc, _company.Rfc);
                            break;
                        default:
                            throw new Exception("Tipo de solicitud no admitido.");
                    }

                    if (string.IsNullOrWhiteSpace(filter)) { throw new Exception("Filtro vacio."); }
                    // The filter uses FechaEmision from midnight to 23:59:59 of the day, with the
                    // dates written in current-culture format.
                    DataRow[] found = MetadataSAT.Select(filter);
                    day.Cantidad = (found != null && found.Length != 0) ? found.Length : 0;
                    // Each day is saved with its count, type and flag.
                    bs_Diario.Save(day);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("SaveCfdiDiario: " + ex.Message);
            }
        }

        /// <summary>
        /// Valida si algún rango tiene más de 500 registros, para activar en la clase CLS_SolicitudesDivididas el Union. 
        /// </summary>
        /// <param name="metadata">Metadata a evaluar</param>
        /// <param name="daily">Días a evauar</param>
        /// <param name="invoiceType">Tipo de comprobante</param>
        /// <param name="companyRfc">RFC de la empresa propietaria de las solicitudes</param>
        private void ValidateMoreThan500(DataTable metadata, List<CLS_SatCfdiDiarioInfo> daily, CLS_SolicitudUsuario_Info.Tipo_Comprobante invoiceType, string companyRfc)
        {
            // Flags a day when more than 500 of its rows share the exact same FechaEmision value.
            // For example, 600 rows spread over distinct seconds pass the first test but leave the
            // flag unchanged, while 501 rows with an identical timestamp set it.
            try
            {
                foreach (CLS_SatCfdiDiarioInfo day in daily)
                {
                    string filter = string.Empty;
                    DateTime Fechainicio = day.Fecha;
                    DateTime FechaFinal = day.Fecha.AddDays(1).AddSeconds(-1);
                    switch (invoiceType)
                    {
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                            filter = string.Format("FechaEmision >= '{0}' AND FechaEmision <= '{1}' AND RFCEmisor = '{2}'", Fechainicio, FechaFinal, companyRfc);
                            break;
                        case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos:
                            filter = string.Format("FechaEmision >= '{0}' AND FechaEmision <= '{1}' AND RFCReceptor = '{2}' AND RFCEmisor <> '{3}'", Fechainicio, FechaFinal, companyRfc, companyRfc);
                            break;
                    }

                    DataRow[] found = metadata.Select(filter);
                    // Grouping is only done for days with more than 500 rows; other days keep
                    // whatever flag they already had.
                    if (found.Length > 500)
                    {
                        day.MasQuinientos = found.GroupBy(row => row["FechaEmision"]).Where(groupedRows => groupedRows.Count() > 500).Any();
                    }
                }
            }
            catch (Exception ex) { throw new Exception("ValidateMoreThan500: " + ex.Message); }
        }

        /// <summary>
        /// Saves the count for each day twice, once as issued and once as received, with the same
        /// filters as SaveCfdiDiario and the MasQuinientos flag always false. A null table returns
        /// without saving anything, unlike SaveCfdiDiario.
        /// </summary>
        public void SaveDailyCFDI(DataTable metadataSAT, DateTime startDate, DateTime endDate)
        {
            try
            {
                if (metadataSAT == null) { return; }
                List<CLS_SatCfdiDiarioInfo> lCfdiDiario = CLS_SatCfdiDiario_BAL.GetDaysFromRank(startDate, endDate); //CFDIs por día
                CLS_SatCfdiDiario_BAL bs_Diario = new CLS_SatCfdiDiario_BAL(_ConnectionString);
                CLS_CompaniaInfo _company = new CLS_CompaniaBAL() { ConnectionString = _ConnectionString }.GetCompaniaInfo();

                foreach (CLS_SatCfdiDiarioInfo days in lCfdiDiario)
                {
                    string filter = string.Empty;
                    DateTime dayStart = days.Fecha;
                    DateTime dayEnd = days.Fecha.AddDays(1).AddSeconds(-1);

                    // Issued: vouchers whose issuer is the company.
                    filter = string.Format("FechaEmision >= '{0}' AND FechaEmision <= '{1}' AND RFCEmisor = '{2}'", dayStart, dayEnd, _company.Rfc);
                    DataRow[] found = null;
                    found = metadataSAT.Select(filter);

                    days.Cantidad = (found != null && found.Length != 0) ? found.Length : 0;
                    days.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    days.MasQuinientos = false;
                    bs_Diario.Save(days);

                    // The same day object is reused. Type, count and flag are overwritten after
                    // the first Save, and the object is then saved again as received.
                    filter = string.Format("FechaEmision >= '{0}' AND FechaEmision <= '{1}' AND RFCReceptor = '{2}' AND RFCEmisor <> '{3}'", dayStart, dayEnd, _company.Rfc, _company.Rfc);
                    found = null;
                    found = metadataSAT.Select(filter);

                    days.Cantidad = (found != null && found.Length != 0) ? found.Length : 0;
                    days.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                    days.MasQuinientos = false;
                    bs_Diario.Save(days);
                }
            }
            catch (Exception ex) { throw new Exception("SaveDailyCFDI: " + ex.Message); }
        }
        #endregion
        /// <summary>
        /// Descarga el archivo de la ruta anterior
        /// </summary>
        /// <param name="Url">Url del archivo a descargar</param>
        /// <param name="FolderDestiny">Carpeta del empaquetado</param>
        /// <param name="NameFile">Nombre del empaquetado</param>
        public void DownloadFile(string Url, string FolderDestiny, string NameFile)
        {
            try
            {
                // Locking on the WebClient makes concurrent downloads on the same instance wait
                // for each other, since a WebClient handles one operation at a time.
                lock (this._WebCliente)
                {
                    if (!Directory.Exists(FolderDestiny)) { Directory.CreateDirectory(FolderDestiny); }
                    this._WebCliente.DownloadFile(new Uri(Url), Path.Combine(FolderDestiny, NameFile));
                }
            }
            catch (Exception ex) { throw new Exception("DownloadFile: " + ex.Message); }
        }

        #region "Descargar Archivos De Demostración"
        /// <summary>
        /// Fixed location of the demo configuration file that DownloadConfig fetches.
        /// </summary>
        private static readonly string _DefaultUrlConfig = "http://localhost/Downloads/AuditanetDemo/ConfigDemos/FilesDemos.txt";
        /// <summary>
        /// Descarga el archivo de configuración para poder descargar los demos.
        /// </summary>
        public void DownloadConfig()
        {
            try
            {
                // Shares the WebClient lock with DownloadFile.
                lock (this._WebCliente)
                {
                    CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo(ConnectionString);
                    if (GeneralConfigInfo == null) { throw new Exception("No existe una configuración general"); }
                    // A DownloadZipPath containing ":\" is treated as absolute; anything else,
                    // including a UNC path, is combined with ExecutionPath. This differs from the
                    // root test in DownloadPackage.
                    index = GeneralConfigInfo.DownloadZipPath.IndexOf(@":\");
                    if (index < 0)
                    { Directorio = Path.Combine(this.ExecutionPath, GeneralConfigInfo.DownloadZipPath, @"Metadatos\Demo"); }
                    else { Directorio = Path.Combine(GeneralConfigInfo.DownloadZipPath, @"Metadatos\Demo"); }

                    string filePath = Path.Combine(Directorio, "FilesDemos.txt");
                    // A missing file is downloaded right away, after creating the demo folder.
                    if (!File.Exists(filePath))
                    {
                        if (!Directory.Exists(Directorio)) { Directory.CreateDirectory(Directorio); }
                        this._WebCliente.DownloadFile(new Uri(_DefaultUrlConfig), filePath);
                    }
                    else
                    {
                        // An existing file is refreshed only when its creation date is not today,
                        // comparing short date strings.
                        DateTime dateTime = File.GetCreationTime(Path.Combine(Directorio, "FilesDemos.txt"));
                        if (!DateTime.Now.ToShortDateString().Equals(dateTime.ToShortDateString()))
                        {
                            // Up to ten attempts, each made only when the file is not in use.
                            // Between attempts it waits a random 0 to 9 seconds; if the file is
                            // busy all ten times, the old copy is kept without an error.
                            for (int i = 0; i < 10; i++)
                            {
                                if (!this.FileIsOpen(filePath))
                                {
                                    if (!Directory.Exists(Directorio)) { Directory.CreateDirectory(Directorio); }
                                    this._WebCliente.DownloadFile(new Uri(_DefaultUrlConfig), filePath);
                                    break;
                                }
                                else { System.Threading.Thread.Sleep((1000 * new Random().Next(10))); }
                            }
                        }
                    }
                }
            }

            catch (Exception ex)
            {
                throw new Exception("DownloadConfig: " + ex.Message);
            }
        }

        /// <summary>
        /// Valida si un archivo esta abierto y con ello se asigne una o varios procesos.
        /// </summary>
        /// <param name="Path">Ruta del archivo a comprobar</param>
        /// <returns>True: Esta Ocupado por un proceso | False: Esta liberado.</returns>
        public bool FileIsOpen(string Path)
        {
            try
            {
                // File.OpenWrite creates the file when it does not exist, so checking a missing
                // path leaves an empty file behind. Exceptions other than IOException, such as
                // access denied, propagate to the caller.
                using (FileStream fs = File.OpenWrite(Path)) { fs.Close(); }
                return false;
            }
            catch (IOException) { return true; }
        }

        /// <summary>
        /// Reads the demo configuration file into a table with nine columns, trying up to ten times
        /// while the file is busy or an I/O error occurs. After ten failed attempts it returns the
        /// table as it stands, which may have no rows or no columns.
        /// </summary>
        public DataTable LoadFileConfig()
        {
            try
            {
                int c = 0;
                DataTable dtMetadataSAT = new DataTable();
                while (c < 10)
                {
                    try
                    {
                        string Archivo = string.Empty;
                        CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo(ConnectionString);
                        if (GeneralConfigInfo == null) { throw new Exception("No existe una configuración general"); }

                        // Uses the same drive-marker rule as DownloadConfig to locate the file.
                        index = GeneralConfigInfo.DownloadZipPath.IndexOf(@":\");
                        if (index < 0)
                        { Archivo = Path.Combine(this.ExecutionPath, GeneralConfigInfo.DownloadZipPath, @"Metadatos\Demo", "FilesDemos.txt"); }
                        else { Archivo = Path.Combine(GeneralConfigInfo.DownloadZipPath, @"Metadatos\Demo", "FilesDemos.txt"); }

                        // A file in use counts as an attempt and is retried at once, without the
                        // wait used after an IOException.
                        if (this.FileIsOpen(Archivo)) { c++; continue; }
                        // The columns are added only on the first attempt that reaches this point.
                        if (dtMetadataSAT.Columns.Count < 1)
                        {
                            dtMetadataSAT.Columns.Add("FechaInicial", typeof(DateTime));
                            dtMetadataSAT.Columns.Add("FechaFinal", typeof(DateTime));
                            dtMetadataSAT.Columns.Add("Solicitud", typeof(string));
                            dtMetadataSAT.Columns.Add("UrlMetadatos", typeof(string));
                            dtMetadataSAT.Columns.Add("ZipMetadatos", typeof(string));
                            dtMetadataSAT.Columns.Add("TotalMetadatos", typeof(int));
                            dtMetadataSAT.Columns.Add("UrlXmls", typeof(string));
                            dtMetadataSAT.Columns.Add("ZipXmls", typeof(string));
                            dtMetadataSAT.Columns.Add("TotalXmls", typeof(int));
                        }

                        string contenido = File.ReadAllText(Archivo);
                        // Removes line feeds not preceded by a carriage return and rewrites the
                        // file, as LoadFile does.
                        if (contenido.Contains("\r\n"))
                            File.WriteAllText(Archivo, System.Text.RegularExpressions.Regex.Replace(contenido, @"(?<!\r)\n", ""));
                        using (StreamReader archivo = new StreamReader(Archivo))
                        {
                            DataRow dRow;
                            string renglon = string.Empty;
                            string[] datos;

                            // The first line is taken as the header and skipped.
                            archivo.ReadLine();
                            while ((renglon = archivo.ReadLine()) != null)
                            {
                                datos = renglon.Split('|');
                                // Only lines with exactly nine pipe-separated fields become rows.
                                // Dates and totals are parsed with the current culture, and blank
                                // fields stay DBNull.
                                if (datos.Length == 9)
                                {
                                    dRow = dtMetadataSAT.NewRow();
                                    if (datos[0] != null && !string.IsNullOrEmpty(datos[0].ToString().Trim())) { dRow[0] = Convert.ToDateTime(datos[0].ToString()); }
                                    if (datos[1] != null && !string.IsNullOrEmpty(datos[1].ToString().Trim())) { dRow[1] = Convert.ToDateTime(datos[1].ToString()); }
                                    if (datos[2] != null && !string.IsNullOrEmpty(datos[2].ToString().Trim())) { dRow[2] = datos[2].ToString(); }
                                    if (datos[3] != null && !string.IsNullOrEmpty(datos[3].ToString().Trim())) { dRow[3] = datos[3].ToString(); }
                                    if (datos[4] != null && !string.IsNullOrEmpty(datos[4].ToString().Trim())) { dRow[4] = datos[4].ToString(); }
                                    if (datos[5] != null && !string.IsNullOrEmpty(datos[5].ToString().Trim())) { dRow[5] = Convert.ToInt32(datos[5].ToString()); }
                                    if (datos[6] != null && !string.IsNullOrEmpty(datos[6].ToString().Trim())) { dRow[6] = datos[6].ToString(); }
                                    if (datos[7] != null && !string.IsNullOrEmpty(datos[7].ToString().Trim())) { dRow[7] = datos[7].ToString(); }
                                    if (datos[8] != null && !string.IsNullOrEmpty(datos[8].ToString().Trim())) { dRow[8] = Convert.ToInt32(datos[8].ToString()); }
                                    dtMetadataSAT.Rows.Add(dRow);
                                }
                            }
                        }
                        // A full read ends the retry loop.
                        break;
                    }
                    catch (IOException)
                    {
                        // An I/O error counts as an attempt and waits a random 0 to 9 seconds
                        // before the next one.
                        c++;
                        System.Threading.Thread.Sleep((1000 * new Random().Next(10)));
                    }
                }
                return dtMetadataSAT;
            }
            catch(Exception ex)
            { throw new Exception("LoadFileConfig: " + ex.Message); }
        }

        private void ExtractFilesDemo(string PathZip, string ZipName)
        {
            try
            {
                // A blank zip path throws before any read is attempted.
                if (string.IsNullOrWhiteSpace(PathZip)) { throw new Exception("No se encontro el archivo zip."); }
                ZipFile file = ZipFile.Read(PathZip);
                file.ExtractAll(PathZip);
            }
            catch (Exception ex)
            { throw new Exception("ExtractFilesDemo: " + ex.Message); }
        }

        private void ExtractProgress(object sender, ExtractProgressEventArgs e)
        {
            // Writes an empty console line once the last entry has been extracted.
            if (e.EventType == ZipProgressEventType.Extracting_AfterExtractEntry && e.EntriesExtracted == e.EntriesTotal)
            {
                Console.WriteLine();
            }
        }
        /// <summary>
        /// Actualizar limite de descarga en caso de que esi cambie por configuracion.
        /// </summary>
        private void UpdateLimit()
        {
            try
            {
                string NombreArchivo = "LimiteDescarga.txt";
                string ArchivoLimite = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, NombreArchivo);
                // Reads the first line of LimiteDescarga.txt in the application folder into the
                // static limit, changing the split size of every instance. A missing file leaves
                // the limit unchanged, and read or parse errors are swallowed.
                if (File.Exists(ArchivoLimite)) { _LimiteCFDIsSAT = Convert.ToInt32(File.ReadAllLines(ArchivoLimite)[0]); }
            }
            catch (Exception)
            { /*No se ocupa forzar caida del servicio por este error*/ Console.WriteLine(); }
        }
        #endregion
        #endregion
        #endregion

        #region "Clases"
        /// <summary>
        /// Rango de fechas para dividir las solicitudes.
        /// </summary>
        public class Rango
        {
            /// <summary>
            /// The debugger shows the range as its start, end and voucher total.
            /// </summary>
            [System.Diagnostics.DebuggerDisplay("Inicio: {Inicial} | Final: {Final} | Total: {TotalComprobantes}", Name = "Rango")]
            public int Id { get; set; }
            /// <summary>
            /// Start of the range; for ranges after a split, midnight of the first day.
            /// </summary>
            public DateTime Inicial { get; set; }
            /// <summary>
            /// End of the range, normally 23:59:59 of its last day.
            /// </summary>
            public DateTime Final { get; set; }
            /// <summary>
            /// Sum of the daily voucher counts that GenerarRangosFechas assigned to this range.
            /// </summary>
            public int TotalComprobantes { get; set; }
        }
        #endregion
    }
}
