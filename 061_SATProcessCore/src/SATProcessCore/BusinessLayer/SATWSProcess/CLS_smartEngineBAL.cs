/*
 * Advances one request record (CLS_SolicitudInfo) by a single workflow step and saves the outcome.
 * Processing asks rutasolicitudesBAL for the next Acciones value and dispatches to an Execute
 * method. Most of these note the status they started from, set CodEstatus and a message, and
 * finish in UpdateSATRequestAndControl, which picks the next route from code, status and action,
 * writes a control row and saves the record with its new status. When GralConfigInfo.EsDemo is
 * true, the send, download, extraction and import-validation steps run demo variants. Steps also
 * update _ServerZeroFeedBack, which the ServerZero request handler returns as progress text.
 */
using ConnectorSATCore.BusinessLayer;
using ConnectorSATCore.EntityObjects;
using ConnectorSATCore.EntityObjects.Enumeradores;
using ConnectorSATCore.EntityObjects.Interfaces;
using ConnectorSATCore.Requester;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.Configuration.Historics;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.Divisions;
using SATProcessCore.BusinessLayer.Historics;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.EntityObjects.Configuration;
using SATProcessCore.EntityObjects.Configuration.Historics;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.Historics;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.Global;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Management;
using System.Net;
using System.Net.NetworkInformation;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using SATProcessCore.BusinessLayer.WebScraping;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;

namespace SATProcessCore.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// The debugger shows the numeric project id and the project connection string for each
    /// instance, which tells apart engines built for different projects.
    /// </summary>
    [DebuggerDisplay("{_ProjectId} | {ConnectionString}", Name = "SmartEngineBAL")]
    public class CLS_smartEngineBAL
    {
        #region Constructor
        /// <summary>
        /// Built over the project ConnectionString. It saves every request record after a step, and
        /// it looks up sibling and parent requests when a divided request finishes.
        /// </summary>
        private readonly CLS_Solicitud_BAL solicitudBAL;
        /// <summary>
        /// Built over ConnectionStringCentral. It builds and saves the control rows that record
        /// each status change, returns the last control row, and counts attempts per status for the
        /// DeterminarFalla steps.
        /// </summary>
        private readonly CLS_controlsolicitudBAL controlsolicitudBAL;
        /// <summary>
        /// Used only by the demo steps, which take from it a configuration table of download URLs,
        /// the file download and the zip extraction.
        /// </summary>
        private readonly CLS_EnvioSolicitudUsuario envioSolicitudUsuario;
        /// <summary>
        /// Built over ConnectionStringCentral. The steps call the user request it returns the
        /// "project" copy, while the "console" or "client" copy comes from a
        /// CLS_SolicitudUsuario_BAL built on the spot over ConnectionString. Stop and import steps
        /// update both copies.
        /// </summary>
        private readonly CLS_SolicitudUsuario_BAL solicitudUsuarioBAL;
        /// <summary>
        /// Over the central connection. It decides the first action for a request in Processing;
        /// later transitions come from CLS_InternalRoutes inside UpdateSATRequestAndControl.
        /// </summary>
        private readonly CLS_rutasolicitudesBAL rutasolicitudesBAL;
        /// <summary>
        /// Stores the result of each verification call, including results with a non-5000 code.
        /// </summary>
        private readonly CLS_Verificacion_BAL VerificacionBAL;
        private readonly CLS_ImportacionCFDI_BAL ImportacionCFDIBAL;
        /// <summary>
        /// Its DiccionarioCodigos turns a status code into the message text that several steps pass
        /// to the control record.
        /// </summary>
        private readonly CLS_EstatusBAL EstatusBAL;
        public Acciones accion = Acciones.Nada;


        private readonly CLS_GeneralConfig_BAL GralConfigBAL;

        /// <summary>
        /// Supplies EsDemo, which switches steps to their demo variants, and DownloadZipPath, the
        /// root under which downloaded packages are looked for during import.
        /// </summary>
        private SATProcessCore.EntityObjects.CLS_GeneralConfig_Info GralConfigInfo;

        /// <summary>
        /// Each step that calls the web service reloads the certificate for ConnectionString and
        /// _ProjectId before building a new CLS_SATWS_Peticiones.
        /// </summary>
        private readonly CLS_Certificate_BAL _Certificate_BAL;

        /// <summary>
        /// Its DownloadAndImportXml is the web scraping path used when a request ends, for historic
        /// cancelled invoices and for scheduled requests that hit the division limit.
        /// </summary>
        private readonly CLS_PhpWebScraping_BAL PhpWebScrapingBAL;
        /// <summary>
        /// Its ValidateSATRequest runs in the finally of Processing, so it sees the request after
        /// any step, whether the step succeeded, failed or did nothing.
        /// </summary>
        private readonly CLS_Reschedule_BAL RescheduleBAL;

        /// <summary>
        /// Splits a request during the Dividir step; it gets both connection strings and the
        /// project id.
        /// </summary>
        private readonly CLS_Division_BAL DivisionBAL;

        /// <summary>
        /// Loads only the general configuration. Every other collaborator and the connection
        /// strings stay null, so this instance cannot run Processing or any step that touches the
        /// databases.
        /// </summary>
        public CLS_smartEngineBAL()
        {
            GralConfigBAL = new CLS_GeneralConfig_BAL("");
            GralConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo();
        }




        /// <summary>
        /// ProyectId must parse as an integer: Convert.ToInt32 throws FormatException for the empty
        /// default, while null would give 0. The project connection holds request records and the
        /// client copy of user requests; the central one holds control rows, routes and the project
        /// copy of user requests.
        /// </summary>
        public CLS_smartEngineBAL(string ConnectionString, string ConnectionStringCentral, string ProyectId = "")
        {
            // The parsed id is reused for certificate lookup, web scraping, division and the
            // standard import.
            _ProjectId = Convert.ToInt32(ProyectId);
            this.ConnectionString = ConnectionString;
            this.ConnectionStringCentral = ConnectionStringCentral;
            solicitudBAL = new CLS_Solicitud_BAL(ConnectionString);
            controlsolicitudBAL = new CLS_controlsolicitudBAL(ConnectionStringCentral);
            solicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(ConnectionStringCentral);
            envioSolicitudUsuario = new CLS_EnvioSolicitudUsuario(ConnectionString, ConnectionStringCentral);
            // The download helper resolves its own files from the application startup folder; the
            // demo steps reset this path before they use it.
            envioSolicitudUsuario.ExecutionPath = Application.StartupPath;
            rutasolicitudesBAL = new CLS_rutasolicitudesBAL(ConnectionStringCentral);
            // Unlike the parameterless constructor, the configuration here is read through the
            // project connection string, so EsDemo and DownloadZipPath are per project.
            GralConfigInfo = new CLS_GeneralConfig_BAL("").GetGeneralConfigInfo(ConnectionString);
            // The import helper gets the project connection through its property rather than a
            // constructor argument; the extraction step builds its own instance instead.
            ImportacionCFDIBAL = new CLS_ImportacionCFDI_BAL
            {
                ConnectionString = ConnectionString
            };
            VerificacionBAL = new CLS_Verificacion_BAL(ConnectionString);
            EstatusBAL = new CLS_EstatusBAL("");
            var confPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Settings.Default.ServiceConfigurationFileName);
            _Certificate_BAL = new CLS_Certificate_BAL();

            // The web scraping helper is bound to this project id and connection, so its downloads
            // and imports land in the same project database as the request records.
            PhpWebScrapingBAL = new CLS_PhpWebScraping_BAL(_ProjectId, ConnectionString, "");
            RescheduleBAL = new CLS_Reschedule_BAL();

            // Division writes child requests, so it needs both the project and the central
            // connection and the project id.
            DivisionBAL = new CLS_Division_BAL(_ProjectId, ConnectionString, ConnectionStringCentral);
        }
        #endregion

        #region Properties
        /// <summary>
        /// Project database: request records, client copies of user requests, verification results
        /// and the historic analysis tables.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Central database: control rows, routing and the project copies of user requests.
        /// </summary>
        public string ConnectionStringCentral { get; set; }
        /// <summary>
        /// Root folder for the log files written by Log. No constructor sets it; while it is null,
        /// Path.Combine throws ArgumentNullException inside Log and the message is only echoed to
        /// the console.
        /// </summary>
        public string ExecutionPath { get; set; }

        /// <summary>
        /// Age limit in hours, compared against the hours elapsed since FechaSolicitud. With 72, a
        /// request sent 30 hours ago is still checked normally; with the default 0, any request
        /// with a positive age is treated as past the limit.
        /// </summary>
        public int HorasVencimiento { get; set; }
        #endregion

        #region Events
        private event GralCallBack _GralCallBack;

        /// <summary>
        /// Forwards a background response only when its StepCustom is not "CONTROLARDESDEAQUI", a
        /// background callback is set and the engine runs inside a form; all three conditions must
        /// hold.
        /// </summary>
        private void Callback_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response.StepCustom != "CONTROLARDESDEAQUI")
                if (_CallBack != null)
                    if (_ExecuteInForm)
                        _GralCallBack(this, e.Response);
        }
        #endregion

        #region Miembros
        /// <summary>
        /// Replaced at the start of each step that calls the web service, so it always carries the
        /// certificate loaded for that call.
        /// </summary>
        CLS_SATWS_Peticiones PeticionesSAT;

        private CLS_BackgroundCallBack _CallBack;
        private CLS_ServerZeroClient _SZClient;
        /// <summary>
        /// Latest progress text. Steps overwrite it with a description of the package being
        /// handled, and Log(msg, true) overwrites it with the log line when file logging is on. The
        /// ServerZero request handler sends it back on data requests.
        /// </summary>
        private string _ServerZeroFeedBack;
        private bool _ExecuteInForm;
        private ICertificate _certificate;
        public string ServerZeroResult;
        public delegate void GralCallBack(object sender, CLS_BackgroundResponseInfo e);
        /// <summary>
        /// Must be set before ServerZeroConnect, which passes it as the port to Connect.
        /// </summary>
        public int Port;
        private int _ProjectId;
        #endregion

        #region Miembros de la interfaz IBackGroundProcess
        /// <summary>
        /// Registers this engine with the ServerZero monitor. A blank Id is replaced by a fixed
        /// identifier, but the Alias still uses the raw Id, so it then starts with "|". Failures
        /// are only logged with IsFeedBack false, so the progress text is not overwritten by the
        /// error.
        /// </summary>
        public void ServerZeroConnect(string Id, string TipoEjecicion)
        {
            try
            {
                var cliente = new CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Smart",
                    Description = "Proceso para " + TipoEjecicion,
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = true,
                    Alias = Id + "|" + TipoEjecicion
                };

                // The request handler is attached before Connect so requests that come in as soon
                // as the client connects are already answered.
                _SZClient = new CLS_ServerZeroClient(cliente);
                _SZClient.OnResquest += SZCliente_OnResquest;
                _SZClient.Connect(Settings.Default.ServerZeroHostName, Port, 1000);
            }
            catch (Exception ex)
            {
                Log("ServerZeroConnect: " + ex.Message, false);
            }
        }

        /// <summary>
        /// Does nothing when ServerZeroConnect never created a client, and swallows any exception
        /// thrown by Disconnect.
        /// </summary>
        public void ServerZeroDisconnect()
        {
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


        /// <summary>
        /// Answers monitor requests. The response always carries the request id; only Data requests
        /// are marked OK and given the current progress text, while other types get a response with
        /// default fields. Each request is logged before the reply is sent.
        /// </summary>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                var response = new CLS_ServerZeroClient.Response(e.Id);
                if (e.ResquestType == CLS_ServerZeroClient.eRequestType.Data)
                {
                    response.OK = true;
                    response.Description = _ServerZeroFeedBack;
                }
                Funciones.Log("SZCliente_OnResquest   : " + e.Id + " | " + _ServerZeroFeedBack + " | " + e.Data, "Cliente_OnResquest");
                sender.SendResponse(response);
            }
            catch (Exception ex)
            {
                Log("SZCliente_OnResquest: " + ex.Message, false);
            }
        }

        #endregion
        /// <summary>
        /// Runs exactly one step for the given request. The action comes from rutasolicitudesBAL
        /// based on the record's current state. The step's own finally normally saves the new
        /// status; if that save throws, the exception arrives in the catch here. The finally then
        /// releases the record and records errors.
        /// </summary>
        public void Processing(CLS_SolicitudInfo SolicitudSat)
        {

            string message = "";
            Acciones ExecuteAction = Acciones.Nada;
            try
            {
                // The next action depends on the stored status of the record; a request in a state
                // with no known route falls to the default branch below.
                ExecuteAction = rutasolicitudesBAL.GetNextStep(SolicitudSat);
                Funciones.Log(string.Format("Solicitud: {0} | {1} | {2}", SolicitudSat.IdSolicitud, SolicitudSat.EstatusAuditaNET, ExecuteAction), "Smart");
                // Preparar deliberately does nothing and Nada only logs, so in both cases the
                // record keeps its status until the next pass. ReintentarAvanceExtraccion shares
                // the default branch with unknown actions.
                switch (ExecuteAction)
                {
                    case Acciones.Enviar:
                        // Demo mode fakes the send by inventing an IdSolicitud instead of calling
                        // the web service.
                        if (GralConfigInfo.EsDemo) ExecuteEnviarDemo(SolicitudSat);
                        else ExecuteEnviar(SolicitudSat);
                        break;
                    case Acciones.Dividir:
                        ExecuteDividir(SolicitudSat);
                        break;
                    case Acciones.MarcarDetenido:
                        ExecuteMarcarDetenido(SolicitudSat);
                        break;
                    case Acciones.Reintentar:
                        ExecuteReintentar(SolicitudSat);
                        break;
                    case Acciones.Verificar:
                        ExecuteVerificar(SolicitudSat);
                        break;
                    case Acciones.IntentarNuevo:
                        ExecuteIntentarNuevo(SolicitudSat);
                        break;
                    case Acciones.DeterminarError:
                        ExecuteDeterminarError(SolicitudSat);
                        break;
                    case Acciones.PrepararDescarga:
                        ExecutePrepararDescarga(SolicitudSat);
                        break;
                    case Acciones.Esperar:
                        ExecuteEsperar(SolicitudSat);
                        break;
                    case Acciones.Descargar:
                        ExecuteDescargar(SolicitudSat);
                        break;
                    case Acciones.ValidarAvance:
                        // Demo mode downloads a package from the URL in the local configuration
                        // table instead of running the automatic download.
                        if (GralConfigInfo.EsDemo) ExecuteValidarAvanceDemo(SolicitudSat);
                        else ExecuteValidarAvance(SolicitudSat);
                        break;
                    case Acciones.DeterminarFalla:
                        ExecuteDeterminarFalla(SolicitudSat);
                        break;
                    case Acciones.MarcarDescargada:
                        ExecuteMarcarDescargada(SolicitudSat);
                        break;
                    case Acciones.Extraer:
                        ExecuteExtraer(SolicitudSat);
                        break;
                    case Acciones.ValidarAvanceExtraccion:
                        // Demo mode extracts the demo zip instead of running the extraction
                        // process against the database.
                        if (GralConfigInfo.EsDemo) ExecuteValidarAvanceExtraccionDemo(SolicitudSat);
                        else ExecuteValidarAvanceExtraccion(SolicitudSat);
                        break;
                    case Acciones.DeterminarFallaExtraccion:
                        ExecuteDeterminarFallaExtraccion(SolicitudSat);
                        break;
                    case Acciones.ReintentarExtraccion:
                        ExecuteReintentarExtraccion(SolicitudSat);
                        break;
                    case Acciones.ReintentarDescarga:
                        ExecuteReintentarDescarga(SolicitudSat);
                        break;
                    case Acciones.Detener:
                        ExecuteDetener(SolicitudSat);
                        break;
                    case Acciones.Importar:
                        ExecuteImportar(SolicitudSat);
                        break;
                    case Acciones.MarcarExtraido:
                        ExecuteMarcarExtraido(SolicitudSat);
                        break;
                    case Acciones.MarcarImportado:
                        ExecuteMarcarImportado(SolicitudSat);
                        break;
                    case Acciones.DeterminarFallaImportacion:
                        ExecuteDeterminarFallaImportacion(SolicitudSat);
                        break;
                    case Acciones.ReintentarImportacion:
                        ExecuteReintentarImportacion(SolicitudSat);
                        break;
                    case Acciones.Terminar:
                        ExecuteTerminar(SolicitudSat);
                        break;
                    case Acciones.Recuperada:
                        ExecuteRecuperada(SolicitudSat);
                        break;
                    case Acciones.Nada:
                        Funciones.Log("No hace nada", "Solicitud_" + SolicitudSat.IdSolicitudUsuario);
                        break;
                    case Acciones.ValidarImportacion:
                        if (GralConfigInfo.EsDemo)
                            ExecuteValidarImportancionDemo(SolicitudSat);
                        else
                            ExecuteValidarImportancion(SolicitudSat);
                        break;
                    case Acciones.Preparar:
                        break;
                    case Acciones.Descartar:
                        DiscardRequest(SolicitudSat);
                        break;
                    case Acciones.ReintentarAvanceExtraccion:
                    default:
                        //aunque no se pueda procesar, es necesario realizar el control de errores para mover la solicitud a ErrorInterno
                        ExecuteDetenerPorErrorInterno(SolicitudSat);
                        break;
                }
                // The 300 ms pause follows a step that completed; when the step throws, control
                // jumps to the catch and the pause is skipped.
                Thread.Sleep(300);
            }
            catch (Exception ex)
            {
                // The message is kept so the finally can pass it to the error log, which writes an
                // entry whenever this text is not blank.
                message = ex.Message;
                Funciones.Log("Processing: " + ex.Message + " | " + ex.StackTrace, "Smar-Processing");
                Console.WriteLine("Processing: " + ex.Message);
                Funciones.Log("Processing fallo  msj=" + ex.Message, "Solicitud_" + SolicitudSat.IdSolicitudUsuario);
            }
            finally
            {
                // The rescheduling check runs first. If it throws, the lines after it in this
                // finally do not run, so Procesando stays true and no error entry is written.
                RescheduleBAL.ValidateSATRequest(SolicitudSat);
                // Clearing Procesando lets the caller pick this record up again on a later pass.
                SolicitudSat.Procesando = false;
                SaveErrorInBitacora(SolicitudSat, ExecuteAction, message);
            }
        }

        /// <summary>
        /// Sends a new request to the web service for vigente CFDI with no complement. A failed
        /// internet check sets 1001 and returns, but the finally still routes and saves the record.
        /// A non-blank message from the first send triggers one more send, whose message replaces
        /// the first.
        /// </summary>
        public void ExecuteEnviar(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.Enviar;
            // Desconocido is what gets recorded as the starting status if an exception hits before
            // the real status is read.
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;

                if (!VerifyInternetConnection())
                {
                    solicitudSAT.CodEstatus = "1001";
                    return;
                }

                _certificate = _Certificate_BAL.GetByConnection(ConnectionString, _ProjectId);
                PeticionesSAT = new CLS_SATWS_Peticiones(_certificate);

                var tipo = TipoDescargaMasivaTerceros.CFDI;
                var estadoComprobante = Estado_Comprobante.Vigente;
                // The returned string is treated as an error text: blank means the send went
                // through.
                message = PeticionesSAT.SendRequestWSSAT(solicitudSAT, tipo, estadoComprobante, Complemento.Ninguno);
                if (!string.IsNullOrWhiteSpace(message))
                {
                    message = PeticionesSAT.SendRequestWSSAT(solicitudSAT, tipo, estadoComprobante, Complemento.Ninguno);
                }
                // The request is also registered on the remote server. SaveRequestOnServer returns
                // -1 instead of throwing, and this call ignores the result, so a failed
                // registration does not change CodEstatus.
                SaveRequestOnServer(solicitudSAT);
            }
            catch (Exception ex)
            {
                // Code 999 plus the exception text goes into the route lookup in the finally.
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Splits the request through DivisionBAL. There is no catch here, so an exception from the
        /// split propagates to Processing after the finally has still saved the record under its
        /// current code.
        /// </summary>
        public void ExecuteDividir(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.Dividir;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;

                DivisionBAL.SplitBySATRequest(solicitudInfoSAT);

                // After the split, code 1015 switches both the recorded starting status and the
                // stored status to DivisionMaximaAlcanzada. The route lookup and the control row
                // then start from that state instead of the original one.
                if (solicitudInfoSAT.CodEstatus == "1015")
                {
                    currentStatus = SolicitudSAT.Status.DivisionMaximaAlcanzada;
                    solicitudInfoSAT.EstatusAuditaNET = SolicitudSAT.Status.DivisionMaximaAlcanzada;
                }
            }
            finally
            {
                // The split reports through Mensaje, so that text, not a local variable, is what
                // goes to the control record.
                var message = solicitudInfoSAT.Mensaje;
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Asks the web service for the state of an earlier request. Steps that stop early leave a
        /// code for the route lookup: 1001 when the internet check fails, 1008 when the request is
        /// past HorasVencimiento, 1016 when the result is Desconocido with the not-found message,
        /// or the service's own code when it is not 5000. Only a 5000 result copies Status and
        /// NumeroCFDIs onto the record.
        /// </summary>
        public void ExecuteVerificar(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.Verificar;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            CLS_VerificacionInfo verificacionInfo = null;
            string message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                if (!VerifyInternetConnection())
                {
                    solicitudSAT.CodEstatus = "1001";
                    return;
                }

                // Uses the engine's own clock helper. With HorasVencimiento 72 and FechaSolicitud
                // 80 hours ago, 80 > 72 sets 1008 without contacting the service.
                if ((Funciones.GetDateTimeNow() - solicitudSAT.FechaSolicitud).TotalHours > HorasVencimiento)
                {
                    solicitudSAT.CodEstatus = "1008";
                    return;
                }
                _certificate = _Certificate_BAL.GetByConnection(ConnectionString, _ProjectId);
                PeticionesSAT = new CLS_SATWS_Peticiones(_certificate);
                // Verification queries all invoice states, unlike the send, which asked only for
                // vigente ones.
                var lsVerificacion = PeticionesSAT.VerifyRequestWSSATNew(solicitudSAT, TipoDescargaMasivaTerceros.CFDI, Estado_Comprobante.TodosLosEstados, Complemento.Ninguno);
                verificacionInfo = new CLS_VerificacionInfo(lsVerificacion);

                if (verificacionInfo == null)
                {
                    return;
                }

                // A 404 result gets one more try after a 60 000 ms (one minute) wait; the second
                // answer is kept whatever it says.
                if (verificacionInfo.CodEstatus.Equals("404"))
                {
                    Thread.Sleep(60000);
                    lsVerificacion = PeticionesSAT.VerifyRequestWSSATNew(solicitudSAT, TipoDescargaMasivaTerceros.CFDI, Estado_Comprobante.TodosLosEstados, Complemento.Ninguno);
                    verificacionInfo = new CLS_VerificacionInfo(lsVerificacion);
                    if (verificacionInfo == null) return;
                }

                // The verification result is stored before its code is checked, so failed and
                // not-found answers are kept too.
                VerificacionBAL.SaveVerificacionInfo(verificacionInfo);
                if (verificacionInfo.EstatusAuditaNET == SolicitudSAT.Status.Desconocido && verificacionInfo.Mensaje == "No se encontro la informacion")
                {
                    solicitudSAT.CodEstatus = "1016";
                    return;
                }

                if (verificacionInfo.CodEstatus != "5000")
                {
                    solicitudSAT.CodEstatus = verificacionInfo.CodEstatus;
                    return;
                }

                solicitudSAT.CodEstatus = "5000";
                solicitudSAT.Status = verificacionInfo.Status;
                solicitudSAT.NumeroCFDIs = verificacionInfo.NumeroCFDIs;

                message = verificacionInfo.Mensaje;
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }

        }

        public void ExecuteReintentar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            Funciones.Log("ExecuteReintentar  no esta implementado", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
        }

        /// <summary>
        /// Accepts only codes 5003, 5004 and 5005, which keep their code and take their message
        /// from DiccionarioCodigos. Any other code is turned into 999 with the text "Solicitud No
        /// Lograda" through the thrown exception, so the route lookup sees 999.
        /// </summary>
        public void ExecuteDeterminarError(CLS_SolicitudInfo solicitudSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.DeterminarError;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                var codigo = solicitudSAT.CodEstatus;
                if (codigo == "5003" || codigo == "5004" || codigo == "5005")
                {
                    message = EstatusBAL.DiccionarioCodigos[codigo];
                }
                else
                {
                    throw new Exception("Solicitud No Lograda");
                }
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Sets 5000 so the route table moves the record on; the step itself does no other work.
        /// </summary>
        public void ExecuteIntentarNuevo(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.IntentarNuevo;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                solicitudSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Like the other pass-through steps, it only sets 5000 and lets UpdateSATRequestAndControl
        /// choose the next status.
        /// </summary>
        public void ExecutePrepararDescarga(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.PrepararDescarga;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                solicitudSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Checks that the machine can continue: no network interface gives 1001, 1000 bytes of
        /// free space or less on the application's drive gives 1002, otherwise 5000. Unlike the
        /// send and verify steps, it does not probe a web address.
        /// </summary>
        public void ExecuteEsperar(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.Esperar;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                // The drive name is the first backslash-separated part of the base folder, so
                // "C:\App\" gives "C:". For a UNC base folder the first part is empty, and the
                // exception from DriveInfo ends up as code 999.
                var info = new DriveInfo(AppDomain.CurrentDomain.BaseDirectory.Split('\\')[0]);
                if (NetworkInterface.GetIsNetworkAvailable())
                {
                    if (info.AvailableFreeSpace > 1000) solicitudSAT.CodEstatus = "5000";
                    else solicitudSAT.CodEstatus = "1002";
                }
                else solicitudSAT.CodEstatus = "1001";
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// The actual download happens in ValidarAvance; this step only sets 5000 so the route can
        /// move to it.
        /// </summary>
        public void ExecuteDescargar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.Descargar;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Runs the automatic package download for the request after an internet check. The
        /// download class gets the request and the project connection, and its result is wrapped in
        /// ResultProcess, whose Code and Message become the record's code and the step message.
        /// Failures are logged to both logs and turned into 999.
        /// </summary>
        public void ExecuteValidarAvance(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.ValidarAvance;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;

                Funciones.Log("ExecuteValidarAvance ", $"Solicitud_{solicitudSAT.Id}");

                // With file logging on, Log also replaces the progress text, so the explicit text
                // set right after it lasts only until the next Log call.
                Log($"INICIA DESCARGA   : {solicitudSAT.Id} | {solicitudSAT.IdSolicitud}");
                _ServerZeroFeedBack = "Descargando Paquetes de solicitud " + solicitudSAT.IdSolicitud;


                if (!VerifyInternetConnection())
                {
                    solicitudSAT.CodEstatus = "1001";
                    return;
                }

                Funciones.Log("ExecuteValidarAvance ", $"Solicitud_{solicitudSAT.Id}");

                Log($"DESCARGA   : {solicitudSAT.Id} | {solicitudSAT.IdSolicitud}   inicia proceso de descarga");

                _certificate = _Certificate_BAL.GetByConnection(ConnectionString, _ProjectId);
                PeticionesSAT = new CLS_SATWS_Peticiones(_certificate);
                var lDescargaCFDIBAL = new CLS_DescargaCFDI_BAL(ConnectionString);
                // StartProcessDowloadAutomatic receives the connection string again even though
                // the helper was built with it; both arguments are the project connection.
                var resultado = new ResultProcess(lDescargaCFDIBAL.StartProcessDowloadAutomatic(solicitudSAT, ConnectionString));
                solicitudSAT.CodEstatus = resultado.Code;
                message = resultado.Message;
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;

                Funciones.Log("ExecuteValidarAvance fallo=" + ex.Message + " ", $"Solicitud_{solicitudSAT.Id}");
                Log($"FALLA DESCARGA    : {solicitudSAT.Id} | {solicitudSAT.IdSolicitud} | {ex.Message}");
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Decides what to tell the user after a download problem, based on the last control row,
        /// and leaves CodEstatus as it is unless an exception occurs. EnColaDescarga only picks an
        /// expired or retry message. For Descargando or DescargaFallida with at most two attempts,
        /// known codes get their dictionary message and any other code throws its own dictionary
        /// message, becoming 999. With three or more attempts the message says the request was
        /// divided.
        /// </summary>
        public void ExecuteDeterminarFalla(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.DeterminarFalla;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                var controlSolicitud = controlsolicitudBAL.GetLastControlSolicitudInfo(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud);
                if (controlSolicitud.EstatusA == SolicitudSAT.Status.EnColaDescarga)
                {
                    // This comparison uses DateTime.Now, so with HorasVencimiento 0 any queued
                    // request with a positive age gets the expired message.
                    if ((DateTime.Now - solicitudInfoSAT.FechaSolicitud).TotalHours > HorasVencimiento) message = "La solicitud se ha vencido";
                    else message = "Reintentando descargar";
                }
                else if (controlSolicitud.EstatusA == SolicitudSAT.Status.Descargando || controlSolicitud.EstatusA == SolicitudSAT.Status.DescargaFallida)
                {
                    // Attempts are counted for the last control row's status; 2 attempts still
                    // fall in this branch and 3 take the division message.
                    if (controlsolicitudBAL.GetCantidadDeIntentos(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, controlSolicitud.EstatusA) <= 2)
                    {
                        var codigo = controlSolicitud.Codigo;
                        if (codigo == "1011" || codigo == "1010" || codigo == "1001")
                        {
                            message = EstatusBAL.DiccionarioCodigos[controlSolicitud.Codigo];
                        }
                        else if (codigo == "5007" || codigo == "5004" || codigo == "5008")
                        {
                            message = EstatusBAL.DiccionarioCodigos[controlSolicitud.Codigo];
                        }
                        else
                        {
                            // Throwing here turns the code into 999 while the dictionary text
                            // becomes the message through the catch.
                            throw new Exception(EstatusBAL.DiccionarioCodigos[controlSolicitud.Codigo]);
                        }
                    }
                    else message = "La solicitud se ha dividido";
                }
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Sets 5000 and takes the matching dictionary text as the message, so the route moves the
        /// record back to downloading.
        /// </summary>
        public void ExecuteReintentarDescarga(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.ReintentarDescarga;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
                message = EstatusBAL.DiccionarioCodigos[solicitudInfoSAT.CodEstatus];
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Stops the user request that owns this record and moves the record on with code 5000 and
        /// a fixed message. Both user request copies are read; they are set to Detenido and saved
        /// only when neither is already Detenido. The project copy is then also written with
        /// SaveSolicitudUsuario, and a scheduled-document log entry is added.
        /// </summary>
        public void ExecuteDetener(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.Detener;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                message = "No se pudo completar la solicitud";
                solicitudInfoSAT.CodEstatus = "5000";
                // Note the casing: SolicitudUsuarioBAL is this local object over the project
                // connection, while solicitudUsuarioBAL is the field over the central one; the two
                // reads below use different databases.
                var SolicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                var projectUserRequest = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                var consoleUserRequest = SolicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                if (projectUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido &&
                    consoleUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                {
                    projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    consoleUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    solicitudUsuarioBAL.Save(projectUserRequest);
                    SolicitudUsuarioBAL.Save(consoleUserRequest);

                    solicitudUsuarioBAL.SaveSolicitudUsuario(projectUserRequest);
                    SaveScheduledDocumentLog(projectUserRequest);
                }
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Pass-through step: 5000 lets the route move the record past the downloaded state.
        /// </summary>
        public void ExecuteMarcarDescargada(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.MarcarDescargada;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Only sets 5000; ValidarAvanceExtraccion does the real extraction.
        /// </summary>
        public void ExecuteExtraer(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.Extraer;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Runs the extraction process through a fresh import helper, passing the project
        /// connection as an argument, and copies the result code and message onto the record.
        /// Exceptions become 999 and are logged. The finally adds a log line before saving the
        /// route.
        /// </summary>
        public void ExecuteValidarAvanceExtraccion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.ValidarAvanceExtraccion;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;

                Log($"INICIA EXTRACCION    : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");

                Funciones.Log("ExecuteValidarAvanceExtraccion ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                // This progress text is set after the Log call above, so it is what the monitor
                // shows while the extraction runs.
                _ServerZeroFeedBack = "Extrayando Paquetes de solicitud " + solicitudInfoSAT.IdSolicitud;

                var lImportacionCFDIBAL = new CLS_ImportacionCFDI_BAL();
                var resultado = new ResultProcess(lImportacionCFDIBAL.ExtractionStartProcess(solicitudInfoSAT, ConnectionString));
                solicitudInfoSAT.CodEstatus = resultado.Code;
                message = resultado.Message;

                Log($"FINALIZA EXTRACCION  : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;

                Funciones.Log("ExtractionStartProcess fallo=" + message, "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                Log($"FALLA EXTRACCION  : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud} | {ex.Message}");
            }
            finally
            {
                Funciones.Log("ExtractionStartProcess finally", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Picks a message after a failed extraction without changing CodEstatus. With at most two
        /// Extrayendo attempts, last codes 1001, 1002 and 1004 get the space-or-network message and
        /// other codes "Paquete incompleto". With three or more attempts the message announces a
        /// division.
        /// </summary>
        public void ExecuteDeterminarFallaExtraccion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.DeterminarFallaExtraccion;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                var intentos = controlsolicitudBAL.GetCantidadDeIntentos(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, SolicitudSAT.Status.Extrayendo);
                if (intentos <= 2)
                {
                    var controlSolicitud = controlsolicitudBAL.GetLastControlSolicitudInfo(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud);
                    if (controlSolicitud.Codigo == "1001" || controlSolicitud.Codigo == "1002" || controlSolicitud.Codigo == "1004")
                    {
                        message = "Detenido por Falta de Espacio o Conexion de Red";
                    }
                    else message = "Paquete incompleto";
                }
                else message = "Diviendo solicitud";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Only sets the message; the route lookup uses the code the record already carries.
        /// </summary>
        public void ExecuteReintentarExtraccion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.ReintentarExtraccion;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                message = "Reintentando descarga";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Pass-through: sets 5000 after extraction so the route can move to import.
        /// </summary>
        public void ExecuteMarcarExtraido(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.MarcarExtraido;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Sets 5000 only; the import itself runs in ValidarImportacion.
        /// </summary>
        public void ExecuteImportar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.Importar;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Imports the extracted invoices for the request. If both user request copies are marked
        /// IsAHistoric, the historic path may only attach XML to analysis incidents; otherwise the
        /// standard import runs with the project id. The finally may set CheckCFDI and saves the
        /// route inside its own try, so errors in that save are only logged and never reach
        /// Processing.
        /// </summary>
        public void ExecuteValidarImportancion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.ValidarImportacion;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                Funciones.Log("ExecuteValidarImportancion ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);

                Log($"INICIA IMPORTACION   : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
                _ServerZeroFeedBack = "Importando comprobantes de solicitud " + solicitudInfoSAT.IdSolicitud;
                var fileNamePath = string.Empty;

                if (!VerificarConeccionBD())
                {
                    solicitudInfoSAT.CodEstatus = "1001";
                }
                // The project copy comes from the central database and the client copy from the
                // project database; the historic branch needs both flags set.
                var projectUserRequest = solicitudUsuarioBAL.GetEntityObjectByIdInterno(solicitudInfoSAT.IdSolicitudUsuario);
                var clientUserRequest = new CLS_SolicitudUsuario_BAL(ConnectionString).GetEntityObjectByIdInterno(solicitudInfoSAT.IdSolicitudUsuario);
                // The folder is DownloadZipPath plus the request's IdSolicitud, normalised by
                // FixPath before use.
                fileNamePath = ImportacionCFDIBAL.FixPath(Path.Combine(GralConfigInfo.DownloadZipPath, solicitudInfoSAT.IdSolicitud));

                var result = new ResultProcess();
                if (clientUserRequest.IsAHistoric && projectUserRequest.IsAHistoric)
                {
                    // The client copy goes into the parameter named projectUserRequest; its
                    // AnalysisID and FechaInicial choose the analysis detail. The fresh
                    // ResultProcess is returned unchanged when no detail or project matches.
                    result = ImportHistoricalSATRequest(solicitudInfoSAT, fileNamePath, clientUserRequest, result);
                }
                else result = new ResultProcess(ImportacionCFDIBAL.ImportacionStartProcess(solicitudInfoSAT, fileNamePath, _ProjectId));
                solicitudInfoSAT.CodEstatus = result.Code;
                message = result.Message;

                Log($"FINALIZA IMPORTACION : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
                Funciones.Log("ImportacionStartProcess fallo=" + ex.Message + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);

                Log($"FALLA IMPORTACION : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud} | {ex.Message}");
            }
            finally
            {
                try
                {
                    // Lists the requests of the same user request, leaving out divided and expired
                    // ones. When nothing is left, CheckCFDI is set on both user request copies.
                    var allRequest = solicitudBAL
                        .GetRequestsInfoByIDRequest(solicitudInfoSAT.IdSolicitudUsuario)
                        .FindAll(x => x.EstatusAuditaNET != SolicitudSAT.Status.Dividida &&
                        !(x.EstatusAuditaNET == SolicitudSAT.Status.Expirada));

                    if (!allRequest.Any())
                    {
                        var projectUserRequest = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                        projectUserRequest.CheckCFDI = true;
                        solicitudUsuarioBAL.Save(projectUserRequest);
                        var clientUserRequestBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                        var clientUserRequest1 = clientUserRequestBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                        clientUserRequest1.CheckCFDI = true;
                        clientUserRequestBAL.Save(clientUserRequest1);
                    }
                    UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
                }
                catch (Exception ex)
                {
                    Funciones.Log("fallo msj=" + ex.Message + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                }
            }
        }

        /// <summary>
        /// Import path for historic requests. The historic configuration must exist, be
        /// non-default, be active and list projects, and the analysis must exist; otherwise it
        /// throws. The detail is the one whose Year and MonthNumber match the user request's
        /// FechaInicial, so a March start selects MonthNumber 3. If detail or project is missing,
        /// the incoming result comes back untouched.
        /// </summary>
        private ResultProcess ImportHistoricalSATRequest(CLS_SolicitudInfo solicitudInfoSAT, string FinalPathZip, CLS_SolicitudUsuario_Info projectUserRequest, ResultProcess resultProcess)
        {
            var config = new CLS_HistoricsConfiguration_BAL().GetConfiguration();
            if (config == null || config.IsDefaultConfiguration || !config.Active || config.HistoricProjects == null || !config.HistoricProjects.Any())
                throw new Exception("La configuracion no puede ser nula");

            var analysisBAL = new CLS_Analysis_BAL(ConnectionString);
            var analysisDetailBAL = new CLS_AnalysisDetail_BAL(ConnectionString);
            var analysis = analysisBAL.GetEntityObject(projectUserRequest.AnalysisID);
            var year = projectUserRequest.FechaInicial.Year;
            var month = projectUserRequest.FechaInicial.Month;
            if (analysis.IsNullObject) throw new Exception("El analisis no puede ser nulo");
            var detail = analysis.Details.Find(x => x.Year == year && x.MonthNumber == month);
            // Only projects flagged Process count; among them the one whose ID equals the analysis
            // ProjectID is used.
            var project = config.HistoricProjects
                .FindAll(x => x.Process)
                .Find(x => x.ID == analysis.ProjectID);

            if (detail != null && project != null)
            {
                // A month with no invoices, or a project that imports incidents, goes through the
                // standard import. Otherwise nothing is imported and the XML files are only
                // matched to incidents.
                if (detail.Invoices == 0 || project.ImportIncidents)
                {
                    resultProcess = new ResultProcess(ImportacionCFDIBAL.ImportacionStartProcess(solicitudInfoSAT, FinalPathZip, _ProjectId));
                    //update for incidences of Canceled type or Cancelacion type
                    if (resultProcess.Code == "5000" && resultProcess.Result == eTypeResult.Successful &&
                        project.ImportIncidents && detail.Incidents.Any())
                    {
                        foreach (var incidence in detail.Incidents)
                        {
                            if (incidence.BillingDate >= solicitudInfoSAT.FechaInicial &&
                                incidence.BillingDate <= solicitudInfoSAT.FechaFinal &&
                                incidence.InvoiceType == solicitudInfoSAT.InvoiceType &&
                                incidence.InvoiceStatus == InvoiceStatus.Canceled)
                            {
                                incidence.Incorporated = true;
                                incidence.ImportationMessage = string.Empty;
                            }
                        }
                        analysisDetailBAL.SaveDetailWithIncidents(detail);
                    }
                }
                else
                {
                    // Builds a list of the XML files in the folder that carry a UUID, so each
                    // incident can find its file by UUID.
                    var fileNames = new List<FileDetail>();
                    var externalFolder = new DirectoryInfo(FinalPathZip);
                    var files = externalFolder.GetFiles("*.xml");
                    // One XmlDocument is reused; LoadXml replaces its content for each file. A new
                    // namespace manager per file keeps one file's prefixes from being used for the
                    // next.
                    var xmlDocument = new XmlDocument();
                    foreach (var file in files)
                    {
                        var xmlText = File.ReadAllText(file.FullName);
                        xmlDocument.LoadXml(xmlText);
                        var XmlNamespaceManager = new XmlNamespaceManager(new NameTable());
                        AddNamespaces(xmlDocument, XmlNamespaceManager);
                        // The path is relative to the document node and needs the cfdi and tfd
                        // prefixes registered by AddNamespaces. Any missing piece yields null
                        // through the ?. chain and the file is skipped.
                        var uuid = xmlDocument.SelectNodes("cfdi:Comprobante/cfdi:Complemento/tfd:TimbreFiscalDigital", XmlNamespaceManager)?[0]?.Attributes?["UUID"]?.Value;
                        if (!string.IsNullOrWhiteSpace(uuid))
                        {
                            fileNames.Add(new FileDetail(file.Name, file.FullName, uuid));
                        }
                    }
                    foreach (var incidence in detail.Incidents)
                    {
                        // UUIDs are compared ignoring case; incidents without a matching file keep
                        // their Xml as it was.
                        var localFile = fileNames.Find(x => x.InternalUUID.Equals(incidence.UUID, StringComparison.OrdinalIgnoreCase));
                        if (localFile != null)
                        {
                            var xml = File.ReadAllText(localFile.FullName);
                            incidence.Xml = xml;
                        }
                    }
                    analysisDetailBAL.SaveDetailWithIncidents(detail);
                    // This branch reports 5000 and Successful even though no invoice was imported,
                    // so the request moves on as if the import succeeded.
                    resultProcess = new ResultProcess("5000", eTypeResult.Successful);
                }
            }
            return resultProcess;
        }

        /// <summary>
        /// Walks the element tree depth first, children before their parent, and registers each
        /// node's prefix and namespace URI. An element in a default namespace registers the empty
        /// prefix. Text and other nodes with neither prefix nor URI are skipped. Attributes are not
        /// part of this walk; only the child nodes are visited.
        /// </summary>
        void AddNamespaces(XmlNode nodes, XmlNamespaceManager namespaceManager)
        {
            foreach (XmlNode node in nodes)
            {
                if (node.HasChildNodes)
                {
                    AddNamespaces(node, namespaceManager);
                }
                if (!string.IsNullOrWhiteSpace(node.Prefix) || !string.IsNullOrWhiteSpace(node.NamespaceURI))
                {
                    namespaceManager.AddNamespace(node.Prefix, node.NamespaceURI);
                }
            }
        }

        /// <summary>
        /// Chooses a message after a failed import. With at most two Importando attempts, last
        /// codes 1001 and 1002 take their dictionary text and other codes "Paquete Incompleto",
        /// leaving CodEstatus untouched. With three or more attempts the code becomes 1006 with
        /// "Solicitud Nueva". Exceptions become 999 with the text prefixed by "Detenido por".
        /// </summary>
        public void ExecuteDeterminarFallaImportacion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.DeterminarFallaImportacion;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                var intentos = controlsolicitudBAL.GetCantidadDeIntentos(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, SolicitudSAT.Status.Importando);
                if (intentos <= 2)
                {
                    var controlSolicitud = new CLS_controlsolicitudInfo();
                    controlSolicitud = controlsolicitudBAL.GetLastControlSolicitudInfo(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud);
                    if (controlSolicitud.Codigo == "1001" || controlSolicitud.Codigo == "1002")
                    {
                        message = EstatusBAL.DiccionarioCodigos[controlSolicitud.Codigo];
                    }
                    else
                    {
                        message = "Paquete Incompleto";
                    }
                }
                else
                {
                    solicitudInfoSAT.CodEstatus = "1006";
                    message = "Solicitud Nueva";
                }
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = "Detenido por " + ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }

        }

        /// <summary>
        /// Only sets the message; the existing code decides the route back to importing.
        /// </summary>
        public void ExecuteReintentarImportacion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.ReintentarImportacion;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                message = "Reintentando importacion";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        public void ExecuteMarcarImportado(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.MarcarImportado;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                solicitudInfoSAT.CodEstatus = "5000";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Sets a completion message and leaves CodEstatus as it is for the route lookup.
        /// </summary>
        private void ExecuteRecuperada(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.Recuperada;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                message = "Recuperacion completa";
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Ends a request. Status aFinalizar sets 5000; any other status keeps its code and reuses
        /// Mensaje. It then tries a web scraping download, historic or standard, and ignores its
        /// errors. A divided child whose siblings are all Finalizado also finalizes its parent. The
        /// record's control rows are then deleted, before the finally saves the final route.
        /// </summary>
        public void ExecuteTerminar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.Terminar;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;

                if (solicitudInfoSAT.EstatusAuditaNET != SolicitudSAT.Status.aFinalizar) 
                    message = solicitudInfoSAT.Mensaje;
                else solicitudInfoSAT.CodEstatus = "5000";

                try
                {
                    // Both copies must be historic for the historic download; otherwise the
                    // standard web scraping download runs with its last argument true.
                    var projectUserRequest = solicitudUsuarioBAL.GetEntityObjectByIdInterno(solicitudInfoSAT.IdSolicitudUsuario);
                    var consoleUserRequest = new CLS_SolicitudUsuario_BAL(ConnectionString).GetEntityObjectByIdInterno(solicitudInfoSAT.IdSolicitudUsuario);
                    if (projectUserRequest.IsAHistoric && consoleUserRequest.IsAHistoric)
                    {
                        DownloadCanceledOfHistoricalSATRequest(solicitudInfoSAT, consoleUserRequest);
                    }
                    else PhpWebScrapingBAL.DownloadAndImportXml(solicitudInfoSAT.FechaInicial, solicitudInfoSAT.FechaFinal, solicitudInfoSAT.InvoiceType, true);
                }
                catch { }

                if (!string.IsNullOrWhiteSpace(solicitudInfoSAT.Padre))
                {
                    var requestInfoSAT = solicitudBAL.GetSATRequestsByParentID(solicitudInfoSAT);
                    // The parent is finalized only when every child has status Finalizado; an
                    // empty child list also passes, because 0 equals 0.
                    if (requestInfoSAT.Count == requestInfoSAT.Count(x => x.EstatusAuditaNET == SolicitudSAT.Status.Finalizado))
                    {
                        var requestSatParent = solicitudBAL.GetByIdGenerico(solicitudInfoSAT.Padre);
                        // The parent's message depends on why it was split or discarded; any other
                        // status keeps its Mensaje but is still set to Finalizado.
                        if (requestSatParent.EstatusAuditaNET == SolicitudSAT.Status.Expirada) requestSatParent.Mensaje = "Solicitud dividida por vencimiento finalizada correctamente";
                        if (requestSatParent.EstatusAuditaNET == SolicitudSAT.Status.Dividida) requestSatParent.Mensaje = "Solicitud dividida por error finalizada correctamente";
                        if (requestSatParent.EstatusAuditaNET == SolicitudSAT.Status.Descartada) requestSatParent.Mensaje = "Solicitud descartada por error finalizada correctamente";
                        requestSatParent.CodEstatus = "5000";
                        requestSatParent.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                        solicitudBAL.Save(requestSatParent);
                        controlsolicitudBAL.EliminarRegistro(requestSatParent.IdSolicitud);
                    }
                }
                // The deletion comes before the finally, so the control row written by
                // UpdateSATRequestAndControl is saved after it.
                controlsolicitudBAL.EliminarRegistro(solicitudInfoSAT.IdSolicitud);
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Historic variant of the final web scraping download. Unlike ImportHistoricalSATRequest,
        /// a missing detail or project throws here; the caller's empty catch swallows it. A month
        /// with no invoices, or a project that imports incidents, runs the download with its last
        /// argument false. Matching canceled incidents are then marked Incorporated.
        /// </summary>
        private void DownloadCanceledOfHistoricalSATRequest(CLS_SolicitudInfo solicitudInfoSAT, CLS_SolicitudUsuario_Info userRequest)
        {
            var config = new CLS_HistoricsConfiguration_BAL().GetConfiguration();
            if (config == null || config.IsDefaultConfiguration || !config.Active || config.HistoricProjects == null || !config.HistoricProjects.Any())
                throw new Exception("La configuracion no puede ser nula");

            var analysisBAL = new CLS_Analysis_BAL(ConnectionString);
            var analysisDetailBAL = new CLS_AnalysisDetail_BAL(ConnectionString);
            var analysis = analysisBAL.GetEntityObject(userRequest.AnalysisID);
            if (analysis.IsNullObject) throw new Exception("El analisis no puede ser nulo");

            var year = userRequest.FechaInicial.Year;
            var month = userRequest.FechaInicial.Month;
            var detail = analysis.Details.Find(x => x.Year == year && x.MonthNumber == month);
            if (detail == null) throw new Exception("Detalle de analisis historico no encontrado");
            var project = config.HistoricProjects
                .FindAll(x => x.Process)
                .Find(x => x.ID == analysis.ProjectID);

            if (project == null) throw new Exception("No se encontro la configuracion del proyecto");

            if (detail.Invoices == 0 || project.ImportIncidents)
            {
                PhpWebScrapingBAL.DownloadAndImportXml(solicitudInfoSAT.FechaInicial, solicitudInfoSAT.FechaFinal, solicitudInfoSAT.InvoiceType, false);
            }
            //update for incidences of Canceled type or Cancelacion type
            if (project.ImportIncidents && detail.Incidents.Any())
            {
                foreach (var incidence in detail.Incidents)
                {
                    if (incidence.BillingDate >= solicitudInfoSAT.FechaInicial &&
                        incidence.BillingDate <= solicitudInfoSAT.FechaFinal &&
                        incidence.InvoiceType == solicitudInfoSAT.InvoiceType &&
                        incidence.InvoiceStatus == InvoiceStatus.Canceled)
                    {
                        incidence.Incorporated = true;
                        incidence.ImportationMessage = string.Empty;
                    }
                }

                // When every incident is Incorporated, the detail is closed: Solved, Result "Ok",
                // the current user's initials, Step Done and an end date.
                if (detail.Incidents.Count == detail.Incidents.Count(x => x.Incorporated))
                {
                    detail.Solved = true;
                    detail.Result = "Ok";
                    detail.WhoSolved = gUsuario.Iniciales;
                    detail.Step = eHistoricStep.Done;
                    detail.EndDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc);
                }

                analysisDetailBAL.SaveDetailWithIncidents(detail);
            }
        }

        /// <summary>
        /// Stops the owning user request like ExecuteDetener, then sets 5000. Tracing the block: if
        /// neither copy was stopped, both become Detenido and no alert is sent. If the project copy
        /// was already stopped, no alert is sent either. The alert goes out only when the console
        /// copy was already Detenido and the project copy was not.
        /// </summary>
        public void ExecuteMarcarDetenido(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var executeAction = Acciones.MarcarDetenido;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;
                var SolicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                var projectUserRequest = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                var consoleUserRequest = SolicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                if (projectUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido &&
                    consoleUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                {
                    projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    consoleUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    solicitudUsuarioBAL.Save(projectUserRequest);
                    SolicitudUsuarioBAL.Save(consoleUserRequest);

                    solicitudUsuarioBAL.SaveSolicitudUsuario(projectUserRequest);
                    SaveScheduledDocumentLog(projectUserRequest);
                }

                solicitudInfoSAT.CodEstatus = "5000";
                if (projectUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                {
                    try
                    {
                        // A failed alert is only logged with the project name and ids, so the stop
                        // still completes.
                        solicitudBAL.SendAlertStopRequest(projectUserRequest);
                    }
                    catch (Exception)
                    {
                        Funciones.Log("Proyecto: " + projectUserRequest.NombreProyecto + " - Solicitud_Usuario: " + solicitudInfoSAT.IdSolicitudUsuario + " - SolicitudSAT:" + solicitudInfoSAT.IdSolicitud, "Detener_Solicitud");
                    }
                }

            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Fallback for actions Processing cannot route. It records the action as ErrorInterno
        /// instead of the dispatched one and stops the user request the same way as ExecuteDetener.
        /// It then sets 999 with a fixed message, so the route lookup receives 999 and
        /// ErrorInterno.
        /// </summary>
        public void ExecuteDetenerPorErrorInterno(CLS_SolicitudInfo solicitudSAT)
        {
            var executeAction = Acciones.ErrorInterno;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                var SolicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                var projectUserRequest = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudSAT.IdSolicitudUsuario);
                var consoleUserRequest = SolicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudSAT.IdSolicitudUsuario);
                if (projectUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido &&
                    consoleUserRequest.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido)
                {
                    projectUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    consoleUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    solicitudUsuarioBAL.Save(projectUserRequest);
                    SolicitudUsuarioBAL.Save(consoleUserRequest);

                    solicitudUsuarioBAL.SaveSolicitudUsuario(projectUserRequest);
                    SaveScheduledDocumentLog(projectUserRequest);
                }
                solicitudSAT.CodEstatus = "999";
                message = "No se encontro una ruta valida para procesar la solicitud actual";
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Marks the request as discarded with 5000 and a fixed message; the route table decides
        /// the discarded status.
        /// </summary>
        public void DiscardRequest(CLS_SolicitudInfo satRequest)
        {
            var executeAction = Acciones.Descartar;
            var currentStatus = SolicitudSAT.Status.Desconocido;
            var message = string.Empty;
            try
            {
                currentStatus = satRequest.EstatusAuditaNET;
                satRequest.CodEstatus = "5000";
                message = "La solicitud se ha descartado";
            }
            catch (Exception ex)
            {
                satRequest.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                UpdateSATRequestAndControl(satRequest, currentStatus, executeAction, message);
            }
        }

        #region Solicitud Demo
        /// <summary>
        /// Demo send: no web service call, just 5000 and a new GUID as IdSolicitud. The starting
        /// status is recorded as Nueva whatever the record holds. The finally registers the request
        /// on the server and saves the route even when the try failed.
        /// </summary>
        public void ExecuteEnviarDemo(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.Nueva;
            var executeAction = Acciones.Enviar;
            var message = string.Empty;
            try
            {
                solicitudInfoSAT.CodEstatus = "5000";
                solicitudInfoSAT.IdSolicitud = Guid.NewGuid().ToString();
            }
            catch (Exception ex)
            {
                solicitudInfoSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                SaveRequestOnServer(solicitudInfoSAT);
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Processing's Verificar case calls ExecuteVerificar even in demo mode. estatus is fixed
        /// to Terminada, so only that case runs: it sets a message and a new GUID, then waits 1.5
        /// s. In the finally, the CodEstatus of the default-built verificacionInfo decides whether
        /// the record's code and Mensaje are overwritten before the info is saved.
        /// </summary>
        public void ExecuteVerificarDemo(CLS_SolicitudInfo solicitudSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.Verificar;
            var verificacionInfo = new CLS_VerificacionInfo();
            var message = string.Empty;
            try
            {
                currentStatus = solicitudSAT.EstatusAuditaNET;
                var estatus = SolicitudSAT.Status.Terminada;
                switch (estatus)
                {
                    case SolicitudSAT.Status.Terminada:
                        message = "Solicitud Terminada";
                        solicitudSAT.IdSolicitud = Guid.NewGuid().ToString();
                        break;
                    case SolicitudSAT.Status.EnProceso:
                        message = "La solicitud aun esta en proceso";
                        break;
                    case SolicitudSAT.Status.Rechazada:
                        message = solicitudSAT.Mensaje;
                        break;
                    case SolicitudSAT.Status.Aceptada:
                        if ((DateTime.Now - solicitudSAT.FechaSolicitud).TotalHours > HorasVencimiento)
                        {
                            message = solicitudSAT.Mensaje;
                        }
                        break;
                    default:
                        throw new Exception("Solicitud No Contestada");
                }

                System.Threading.Thread.Sleep(1500);
            }
            catch (Exception ex)
            {
                solicitudSAT.CodEstatus = "999";
                message = ex.Message;
            }
            finally
            {
                if (verificacionInfo != null)
                {
                    if (verificacionInfo.CodEstatus != "5000")
                    {
                        solicitudSAT.CodEstatus = verificacionInfo.CodEstatus;
                        solicitudSAT.Mensaje = message;
                    }
                    VerificacionBAL.SaveVerificacionInfo(verificacionInfo);
                }
                UpdateSATRequestAndControl(solicitudSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Demo download: after an internet check, it downloads the config, picks the config rows
        /// whose range covers the request dates and downloads the first row's UrlXmls as
        /// IdSolicitud.zip. Exceptions are logged but do not set 999. The finally replaces message
        /// with Mensaje, so an exception's text reaches the control record only if Mensaje already
        /// held it.
        /// </summary>
        public void ExecuteValidarAvanceDemo(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.ValidarAvance;
            var message = string.Empty;
            try
            {
                Funciones.Log("ExecuteValidarAvance ", $"Solicitud_{solicitudInfoSAT.Id}");

                Log($"INICIA DESCARGA   : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
                _ServerZeroFeedBack = "Descargando Paquetes de solicitud " + solicitudInfoSAT.IdSolicitud;
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;

                if (!VerifyInternetConnection())
                {
                    solicitudInfoSAT.CodEstatus = "1001";
                    Funciones.Log("ExecuteValidarAvance 1001 ", $"Solicitud_{solicitudInfoSAT.Id}");
                    // The missing connection is turned into an exception so the download is
                    // skipped; CodEstatus stays 1001 for the route lookup.
                    throw new Exception(EstatusBAL.DiccionarioCodigos[solicitudInfoSAT.CodEstatus]);
                }

                var path = string.Empty;
                envioSolicitudUsuario.ExecutionPath = Application.StartupPath;
                DataTable tbConfig = new DataTable();

                System.Threading.Thread.Sleep(100);
                envioSolicitudUsuario.DownloadConfig();
                tbConfig = envioSolicitudUsuario.LoadFileConfig();
                // A DownloadZipPath without ":\" is treated as relative: "Descargas" becomes a
                // folder under the startup path, while "D:\Zips" is used as it is.
                var id = GralConfigInfo.DownloadZipPath.IndexOf(":\\");

                if (tbConfig == null || tbConfig.Rows.Count <= 0)
                    throw new Exception("No se encontró la ruta de descarga");

                var rows = tbConfig.Select(string.Format("FechaInicial<='{0}' AND FechaFinal >= '{1}'",
                    solicitudInfoSAT.FechaInicial,
                    solicitudInfoSAT.FechaFinal));

                if (id < 0)
                    path = Path.Combine(Application.StartupPath, GralConfigInfo.DownloadZipPath,
                        "Metadatos\\Importacion xml\\FacturasEmitidas\\XML\\" + solicitudInfoSAT.IdSolicitud);
                else
                    path = Path.Combine(GralConfigInfo.DownloadZipPath,
                        "Metadatos\\Importacion xml\\FacturasEmitidas\\XML\\" + solicitudInfoSAT.IdSolicitud);
                // If no config row covers the request dates, rows[0] throws
                // IndexOutOfRangeException, which the catch logs.
                envioSolicitudUsuario.DownloadFile(rows[0]["UrlXmls"].ToString(), path, solicitudInfoSAT.IdSolicitud + ".zip");
                solicitudInfoSAT.Mensaje = "Descargando Paquetes";

                Log($"FINALIZA DESCARGA : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
            }
            catch (Exception ex)
            {
                message = ex.Message;
                Funciones.Log("ExecuteValidarAvance fallo=" + ex.Message + " ", $"Solicitud_{solicitudInfoSAT.Id}");
                Log($"FALLA DESCARGA    : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud} | {ex.Message}");
            }
            finally
            {
                message = solicitudInfoSAT.Mensaje;
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Demo extraction: loads the config table already on disk, without downloading it again,
        /// builds the same package folder as the demo download and extracts IdSolicitud.zip from
        /// it. The helper's path is set to the base directory here but to the startup path in the
        /// demo download. Exceptions leave CodEstatus unchanged and only set the message.
        /// </summary>
        public void ExecuteValidarAvanceExtraccionDemo(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.ValidarAvanceExtraccion;
            var message = string.Empty;
            try
            {
                Log($"INICIA EXTRACCION    : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
                Funciones.Log("ExecuteValidarAvanceExtraccion ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;

                var path = string.Empty;

                envioSolicitudUsuario.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                DataTable tbConfig = new DataTable();

                System.Threading.Thread.Sleep(100);
                tbConfig = envioSolicitudUsuario.LoadFileConfig();

                if (tbConfig == null || tbConfig.Rows.Count <= 0)
                    throw new Exception("No se encontro la ruta de descarga");

                var rows = tbConfig.Select(string.Format("FechaInicial<='{0}' AND FechaFinal >= '{1}'",
                    solicitudInfoSAT.FechaInicial,
                    solicitudInfoSAT.FechaFinal));
                var id = GralConfigInfo.DownloadZipPath.IndexOf(":\\");

                if (id < 0)
                    path = Path.Combine(Application.StartupPath, GralConfigInfo.DownloadZipPath,
                        "Metadatos\\Importacion xml\\FacturasEmitidas\\XML\\" + solicitudInfoSAT.IdSolicitud);
                else
                    path = Path.Combine(GralConfigInfo.DownloadZipPath,
                        "Metadatos\\Importacion xml\\FacturasEmitidas\\XML\\" + solicitudInfoSAT.IdSolicitud);
                envioSolicitudUsuario.ExtractFiles(Path.Combine(path, solicitudInfoSAT.IdSolicitud + ".zip"), solicitudInfoSAT.IdSolicitud + ".zip");
                message = "Extrayendo paquetes";
                solicitudInfoSAT.Mensaje = message;

                Log($"FINALIZA EXTRACCION  : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
            }
            catch (Exception ex)
            {
                message = ex.Message;
                Funciones.Log("ExtractionStartProcess fallo=" + message, "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                Log($"FALLA EXTRACCION  : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud} | {ex.Message}");
            }
            finally
            {
                Funciones.Log("ExtractionStartProcess finally", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
            }
        }

        /// <summary>
        /// Demo import: builds the same package folder as the other demo steps and runs the
        /// standard import. A failed database check sets 1001 and isImportacion false but does not
        /// stop the import. An exception changes the target status to ImportacionFallida. The
        /// finally sets CheckCFDI on both user request copies and saves its own control row.
        /// UpdateSATRequestAndControl then saves a second one, all inside a try that only logs
        /// failures.
        /// </summary>
        public void ExecuteValidarImportancionDemo(CLS_SolicitudInfo solicitudInfoSAT)
        {
            var currentStatus = SolicitudSAT.Status.EnProceso;
            var newStatus = SolicitudSAT.Status.EnProceso;
            var executeAction = Acciones.ValidarImportacion;
            var message = string.Empty;
            var isImportacion = true;
            try
            {
                Funciones.Log("ExecuteValidarImportancion ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);

                Log($"INICIA IMPORTACION   : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
                _ServerZeroFeedBack = "Importando comprobantes de solicitud " + solicitudInfoSAT.IdSolicitud;
                currentStatus = solicitudInfoSAT.EstatusAuditaNET;

                var fileNamePath = string.Empty;

                if (!VerificarConeccionBD())
                {
                    isImportacion = false;
                    solicitudInfoSAT.CodEstatus = "1001";
                }
                //ver la ruta de la importacion.
                if (GralConfigInfo.DownloadZipPath.IndexOf(":\\") < 0)
                {
                    fileNamePath = Path.Combine(Application.StartupPath, GralConfigInfo.DownloadZipPath,
                        "Metadatos\\Importacion xml\\FacturasEmitidas\\XML\\" + solicitudInfoSAT.IdSolicitud);
                }
                else
                {
                    fileNamePath = Path.Combine(GralConfigInfo.DownloadZipPath,
                        "Metadatos\\Importacion xml\\FacturasEmitidas\\XML\\" + solicitudInfoSAT.IdSolicitud);
                }

                System.Threading.Thread.Sleep(100);
                var result = new ResultProcess(ImportacionCFDIBAL.ImportacionStartProcess(solicitudInfoSAT, fileNamePath, _ProjectId));

                solicitudInfoSAT.CodEstatus = result.Code;
                message = result.Message;

                Log($"FINALIZA IMPORTACION : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud}");
            }
            catch (Exception ex)
            {
                message = ex.Message;
                Funciones.Log("ImportacionStartProcess fallo=" + message + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);

                newStatus = SolicitudSAT.Status.ImportacionFallida;
                Log($"FALLA IMPORTACION : {solicitudInfoSAT.Id} | {solicitudInfoSAT.IdSolicitud} | {ex.Message}");
            }
            finally
            {
                try
                {
                    Funciones.Log("ImportacionStartProcess finally ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    var SolicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                    Funciones.Log("SolicitudUsuarioProyectBal" + SolicitudUsuarioBAL.ConnectionString + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    var projectUserRequest = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                    Funciones.Log("obtener 1" + SolicitudUsuarioBAL.ConnectionString + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    var consoleUserRequest = SolicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                    Funciones.Log("obtener 2" + SolicitudUsuarioBAL.ConnectionString + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    projectUserRequest.CheckCFDI = true;
                    Funciones.Log(" SolicitudUsuarioCental.CheckCFDI " + SolicitudUsuarioBAL.ConnectionString + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    consoleUserRequest.CheckCFDI = true;
                    Funciones.Log("SolicitudUsuarioProyect.CheckCFDI" + SolicitudUsuarioBAL.ConnectionString + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    // This control row goes from currentStatus to newStatus: EnProceso after a
                    // successful import, ImportacionFallida after an exception.
                    var controlSolicitud = controlsolicitudBAL.BuildControlSolicitud(solicitudInfoSAT, currentStatus, newStatus, Acciones.ValidarImportacion, message, isImportacion);
                    Funciones.Log("BuildControlSolicitud" + SolicitudUsuarioBAL.ConnectionString + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    // The stored status is changed before the route lookup below, so
                    // UpdateSATRequestAndControl routes from newStatus while still recording
                    // currentStatus as the start.
                    solicitudInfoSAT.EstatusAuditaNET = newStatus;
                    Funciones.Log("solicitudUsuarioBAL.Save(SolicitudUsuarioCental)", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    solicitudUsuarioBAL.Save(projectUserRequest);
                    Funciones.Log("solicitudUsuarioBAL.Save(SolicitudUsuarioCental)", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    SolicitudUsuarioBAL.Save(consoleUserRequest);
                    Funciones.Log("solicitudBAL.Save(solicitudInfoSAT)", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    solicitudBAL.Save(solicitudInfoSAT);
                    Funciones.Log("controlsolicitudBAL.Save(controlsolicitudInfo)", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    controlsolicitudBAL.Save(controlSolicitud);
                    Funciones.Log("ExecuteValidarImportancion guarda solicitudsat estatusAuditanet=" + solicitudInfoSAT.EstatusAuditaNET + " msj=" + message + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                    UpdateSATRequestAndControl(solicitudInfoSAT, currentStatus, executeAction, message);
                }
                catch (Exception ex)
                {
                    Funciones.Log("fallo msj=" + ex.Message + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                }
            }
        }
        #endregion




        #region Methods
        /// <summary>
        /// Builds a child request for a new date range from a parent. It copies the RFCs and the
        /// import flags, stamps FechaSolicitud with the current time and fixes TipoSolicitud to
        /// "CFDI". Padre gets the parent's IdSolicitud, or "" when that is blank. Exceptions come
        /// back wrapped with the method name.
        /// </summary>
        private CLS_SolicitudInfo BuildSolicitudSAT(CLS_SolicitudInfo solicitudInfoSAT, DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                return new CLS_SolicitudInfo
                {
                    IdSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = fechaInicial,
                    FechaFinal = fechaFinal,
                    RFCSolicitante = solicitudInfoSAT.RFCSolicitante,
                    RFCEmisor = solicitudInfoSAT.RFCEmisor,
                    RFCReceptor = solicitudInfoSAT.RFCReceptor,
                    TipoSolicitud = "CFDI",
                    ImportClients = solicitudInfoSAT.ImportClients,
                    ImportEmployesProduct = solicitudInfoSAT.ImportEmployesProduct,
                    ImportEmployes = solicitudInfoSAT.ImportEmployes,
                    ImportProducts = solicitudInfoSAT.ImportProducts,
                    ImportSuplierProduct = solicitudInfoSAT.ImportSuplierProduct,
                    ImportSuppliers = solicitudInfoSAT.ImportSuppliers,
                    Padre = !string.IsNullOrWhiteSpace(solicitudInfoSAT.IdSolicitud) ? solicitudInfoSAT.IdSolicitud : ""
                };
            }
            catch (Exception e)
            {
                throw new Exception("BuildSolicitudSAT: " + e.Message);
            }
        }

        /// <summary>
        /// Deletes the downloaded package folder of a request only when it holds no .zip files. A
        /// folder that does not exist makes GetFiles throw DirectoryNotFoundException, which is
        /// rethrown with the method name in front.
        /// </summary>
        private void EliminarComprobantesDescargados(CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                var countArchivos = 0;
                var path = Path.Combine(GralConfigInfo.DownloadZipPath, SolicitudInfo.IdSolicitud);
                var dinfo = new DirectoryInfo(path);
                if (dinfo == null) return;
                FileInfo[] Files = dinfo.GetFiles("*.zip");
                // Counts the zip files; any count above zero keeps the folder.
                foreach (var file in Files)
                {
                    countArchivos++;
                }

                if (Directory.Exists(path))
                {
                    if (countArchivos > 0)
                    {
                        return;
                    }
                    Directory.Delete(path, true);
                }
            }
            catch (Exception e)
            {
                throw new Exception("EliminarComprobantesDescargados: " + e.Message);
            }
        }

        /// <summary>
        /// Rebuilds a user request from its request records. FechaInicial comes from the first
        /// record and FechaFinal from the last, so it depends on the order
        /// GetSolicitudesSATByIdInterno returns them. A null list throws; an empty list fails on
        /// the index. A blank RFCEmisor marks it as Recibidos, otherwise Emitidos.
        /// </summary>
        private CLS_SolicitudUsuario_Info RestaurarSolicitudUsuario(CLS_SolicitudInfo solicitudInfo)
        {
            var lsSolicitudSAT = solicitudBAL.GetSolicitudesSATByIdInterno(solicitudInfo.IdSolicitudUsuario);
            if (lsSolicitudSAT == null) throw new Exception("No hay SolicitudesSAT para restaurar la Solicitud de usuario");
            return new CLS_SolicitudUsuario_Info
            {
                Fecha = solicitudInfo.FechaSolicitud,
                IdInterno = solicitudInfo.IdSolicitudUsuario,
                TipoComprobante = string.IsNullOrWhiteSpace(solicitudInfo.RFCEmisor) ? CLS_SolicitudUsuario_Info.Tipo_Comprobante.Recibidos : CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos,
                ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.Usuario,
                FechaInicial = lsSolicitudSAT[0].FechaInicial,
                FechaFinal = lsSolicitudSAT[lsSolicitudSAT.Count -1].FechaFinal,
                TipoSolicitud = "CFDI",
                Metadatos = true,
                CFDI = true,
                CheckCFDI = true,
                CheckMetadatos = false,
                CheckSolicitudesSAT = true
            };
        }

        /// <summary>
        /// Logs and also makes the message the monitor's progress text.
        /// </summary>
        private void Log(string msg)
        {
            Log(msg, true);
        }

        /// <summary>
        /// Writes a line to a daily file under ExecutionPath\ServiceLog\SATProcessTMP, but only
        /// when the SaveLogFiles setting converts to true. With logging off, even the progress text
        /// is not updated. A message at 14:05:09.123 is written as "14:05:09 123 - message". Any
        /// failure is echoed to the console and never thrown.
        /// </summary>
        private void Log(string msg, bool IsFeedBack)
        {
            try
            {
                if (!Convert.ToBoolean(Settings.Default.SaveLogFiles)) return;
                var date = Funciones.GetDateTimeNow();
                if (IsFeedBack)
                {
                    _ServerZeroFeedBack = msg.Trim();
                }
                var folderPath = Path.Combine(ExecutionPath, "ServiceLog", "SATProcessTMP");
                if (!Directory.Exists(folderPath))
                {
                    Directory.CreateDirectory(folderPath);
                }
                var fileName = Path.Combine(folderPath, string.Format("LOG_ANDG_{0}.txt", date.ToString("yyyy-MM-dd")));
                var info = string.Format("{0} - {1}{2}", date.ToString("HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(fileName, info);
            }
            catch (Exception e)
            {
                Console.WriteLine("LOG: " + e.Message);
            }
        }

        /// <summary>
        /// Applies the routing result of a step. The next route comes from the shared
        /// CLS_InternalRoutes instance using CodEstatus, the stored status and the action. A Nada
        /// or ErrorInterno route writes a diagnostic block to the "RutasDesconocidas" log but is
        /// still applied. The control row is saved before the record, so a failure in the record
        /// save leaves the control row in place.
        /// </summary>
        private void UpdateSATRequestAndControl(CLS_SolicitudInfo solicitudSAT, SolicitudSAT.Status currentStatus, Acciones currentAction, string message)
        {
            try
            {
                var nextRouteSAT = CLS_InternalRoutes.GetInstance().GetNextRoute(solicitudSAT.CodEstatus, solicitudSAT.EstatusAuditaNET, currentAction);
                if (nextRouteSAT.Accion == Acciones.Nada || nextRouteSAT.Accion == Acciones.ErrorInterno)
                {
                    try
                    {
                        var msgUnknownRoute = new StringBuilder();
                        msgUnknownRoute.AppendLine($"|--------------------------------------------------------------------------------| ");
                        msgUnknownRoute.AppendLine($" SOLICITUD USUARIO -> {solicitudSAT?.IdSolicitudUsuario}");
                        msgUnknownRoute.AppendLine($" SOLICITUD SAT -----> {solicitudSAT?.IdSolicitud}");
                        msgUnknownRoute.AppendLine($" ESTATUS -----------> {solicitudSAT?.EstatusAuditaNET}");
                        msgUnknownRoute.AppendLine($" CURRENT ESTATUS ---> {currentStatus}");
                        msgUnknownRoute.AppendLine($" TIPO SOLICITUD ----> {solicitudSAT?.InvoiceType}");
                        msgUnknownRoute.AppendLine($" COD ESTATUS -------> {solicitudSAT?.CodEstatus}");
                        msgUnknownRoute.AppendLine($" ACCION EJECUTADA --> {currentAction}");
                        msgUnknownRoute.AppendLine($" MENSAJE -----------> {message}");

                        Funciones.Log(msgUnknownRoute.ToString(), "RutasDesconocidas");
                    }
                    catch (Exception ex)
                    {
                        Funciones.Log(ex.Message, "Error_Log_Rutas");
                    }
                }
                // The route message leads: route text "A" and step text "B" give "A B"; a blank
                // step text leaves just "A".
                if (string.IsNullOrWhiteSpace(message))
                {
                    message = nextRouteSAT.Message;
                }
                else message = nextRouteSAT.Message + " " + message;
                solicitudSAT.Mensaje = message;
                // The control row records the move from the status the step started in to the
                // route's new status.
                SaveControl(solicitudSAT, currentStatus, nextRouteSAT.NewStatus, currentAction, solicitudSAT.Mensaje);
                solicitudSAT.EstatusAuditaNET = nextRouteSAT.NewStatus;
                solicitudBAL.Save(solicitudSAT);

                Funciones.Log($"Solicitud: {solicitudSAT.IdSolicitud} | {solicitudSAT.InvoiceType} | {solicitudSAT.EstatusAuditaNET} | Accion: {currentAction} | Msj: {message}", "Save-Control");
            }
            catch (Exception ex)
            {
                // For a 999 request with a message, the message, which by now includes the route
                // text, becomes the exception text. Other failures are logged with their stack and
                // rethrown. Callers run this in finally blocks, so the exception reaches
                // Processing's catch.
                if (solicitudSAT.CodEstatus == "999" && !string.IsNullOrWhiteSpace(message))
                {
                    throw new Exception(message);
                }
                Funciones.Log($"{solicitudSAT.Id} |Error: {ex.StackTrace}", "Save-Control");
                throw ex;
            }
        }

        private void SaveControl(CLS_SolicitudInfo solicitudSAT, SolicitudSAT.Status currentStatus, SolicitudSAT.Status newStatus, Acciones currentAction, string message)
        {
            // The last argument is passed as true here; only the demo import step may pass false.
            var controlSolicitudInfo = controlsolicitudBAL.BuildControlSolicitud(solicitudSAT, currentStatus, newStatus, currentAction, message, true);
            controlsolicitudBAL.Save(controlSolicitudInfo);
        }

        /// <summary>
        /// Returns false at once when no network interface is up. Otherwise it tries up to three
        /// requests (counter 0, 1 and 2) and waits 5 s after each failure, so three failures take
        /// at least 15 s. Any response counts as connected. GetResponse throws for HTTP error
        /// statuses, so those count as failures. The response is closed after each try.
        /// </summary>
        private bool VerifyInternetConnection()
        {
            if (!NetworkInterface.GetIsNetworkAvailable()) return false;
            var url = @"https://connectivity-check.example/service.svc";
            var counter = 0;
            var connected = false;
            while (counter <= 2 && !connected)
            {
                WebResponse resp = null;
                try
                {
                    resp = WebRequest.Create(new Uri(url)).GetResponse();
                    connected = resp != null;
                }
                catch (Exception e)
                {
                    Funciones.Log("Error: " + e.Message, "SmartEngine-InternetVerification");
                    counter += 1;
                    System.Threading.Thread.Sleep(5000);
                }
                finally
                {
                    resp?.Close();
                }
            }
            return connected;
        }

        /// <summary>
        /// Wraps any exception from the connection check into a new Exception with the same
        /// message; the import steps catch it as 999.
        /// </summary>
        private bool VerificarConeccionBD()
        {
            try
            {
                if (!SqlHelper.VerifyDatabaseConnection(ConnectionString)) return false;
                return true;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Adds an Information entry to the scheduled document log when a user request is stopped.
        /// It goes on if the request is scheduled or has a positive ScheduledDocumentID. It also
        /// needs the document to exist and have a positive RescheduledDocumentId. The source label
        /// depends on ByWebScraping, and errors are swallowed so a stop never fails here.
        /// </summary>
        private void SaveScheduledDocumentLog(CLS_SolicitudUsuario_Info userRequest)
        {
            try
            {
                if (!userRequest.IsScheduled && userRequest.ScheduledDocumentID <= 0) return;
                var scheduledDocument = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");
                var document = scheduledDocument.GetScheduledDocument(userRequest.ScheduledDocumentID);
                if (document == null || document.RescheduledDocumentId <= 0) return;
                var documentLogBAL = new CLS_ScheduledDocumentLog_BAL("");
                var source = userRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";
                var title = "Deteniendo Solicitud";
                var message = $"La solicitud de {userRequest.TipoComprobante} se ha detenido {source}";
                documentLogBAL.SaveLog(userRequest, eLogType.Information, title, message, false);
            }
            catch (Exception) { }
        }
        #endregion

        /// <summary>
        /// Fallback download for scheduled requests. Both user request copies must exist and be
        /// scheduled, and the scheduled document must exist. A HISTORICO document only marks the
        /// record Detenido with an explanatory message. Others run the web scraping download. A
        /// Support-level log entry is written in both cases, and errors are only logged with the
        /// project id.
        /// </summary>
        public void DownloadSATRequestByWebScraping(CLS_SolicitudInfo satRequest)
        {
            try
            {
                var consoleUserRequestBAL = new CLS_SolicitudUsuario_BAL(ConnectionString);
                var projectUserRequest = solicitudUsuarioBAL.GetEntityObjectByIdInterno(satRequest.IdSolicitudUsuario);
                var consoleUserRequest = consoleUserRequestBAL.GetEntityObjectByIdInterno(satRequest.IdSolicitudUsuario);
                if (projectUserRequest == null || consoleUserRequest == null ||
                    !projectUserRequest.IsScheduled || !consoleUserRequest.IsScheduled) return;
                var scheduledDocument = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");
                var document = scheduledDocument.GetScheduledDocument(projectUserRequest.ScheduledDocumentID);
                if (document == null) return;
                if (document.ProcessAs == eProcessAs.HISTORICO)
                {
                    satRequest.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                    satRequest.Mensaje = "No se pudo completar el periodo solicitado debido a que alcanzó el limite de división y es un histórico";
                    solicitudBAL.Save(satRequest);
                }
                else PhpWebScrapingBAL.DownloadAndImportXml(satRequest.FechaInicial, satRequest.FechaFinal, satRequest.InvoiceType, false);

                var documentLogBAL = new CLS_ScheduledDocumentLog_BAL("");
                var source = projectUserRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";
                var title = $"Descargando por Web Scraping";
                var message = $"La Solicitud de {projectUserRequest.TipoComprobante} se ha descargado mediante Web Scraping {source}";
                documentLogBAL.SaveLog(projectUserRequest, eLogType.Information, title, message, false, eLogLevel.Support);
            }
            catch (Exception ex)
            {
                Funciones.Log("DownloadSATRequestByWebScraping: " + ex.Message, $"Smart-Engine-{_ProjectId}");
            }
        }

        #region WebService Logic

        /// <summary>
        /// Registers a request with the remote request service and returns its numeric result. The
        /// service connection is the Estuder connection of the record's own ProjectId, not
        /// _ProjectId. Dates use "yyyy-MM-dd H:mm:ss", so nine o'clock is written "9:00:00".
        /// Non-empty Comments from the answer are thrown, and any failure, including a non-numeric
        /// Result, returns -1 with only a Trace line.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> param = new Dictionary<string, string>();
                param.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                param.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                param.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                param.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                param.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                param.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                param.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                // The status sent is fixed to "Aceptada" and the Id to "0" for every registration,
                // real or demo.
                param.Add("StatusSAT", "Aceptada");
                param.Add("Id", "0");
                var okSATbll = new CLS_RequestService(SATProcessCore.BusinessLayer.Permissions.CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(SATWSSolicitudInfo.ProjectId, "").EstuderConnectionString);

                var response = okSATbll.CreateXML_Call("Solicitud", param, SATWSSolicitudInfo.ProjectId);
                var response_ = okSATbll.SaveRequestSAT(response);

                string Result = okSATbll.GetValueAttrib(response_, "Response", "Answer", "Result", "Value");
                okSATbll.GetValueAttrib(response_, "Response", "Answer", "Result", "Message");
                string Comments = okSATbll.GetValueAttrib(response_, "Response", "Answer", "Result", "Comments");

                if (!string.IsNullOrEmpty(Comments))
                {
                    throw new Exception(Comments);
                }

                return Convert.ToInt32(Result);
            }
            catch (Exception e)
            {
                Trace.WriteLine("SaveRequestOnServer: " + e.Message);
                return -1;
            }

        }
        #endregion

        #region Reproceso
        /// <summary>
        /// Writes a bitácora entry for the current user when the request ended with 999 or
        /// Processing caught an error text. The entry carries the RFC, IdSolicitud, action and
        /// Mensaje, or "Error desconocido" when Mensaje is blank. Failures while writing are logged
        /// and not thrown, so the caller's finally completes.
        /// </summary>
        public static void SaveErrorInBitacora(CLS_SolicitudInfo SolicitudSat, Acciones ExecuteAction, string error_msg)
        {
            try
            {
                if (SolicitudSat.CodEstatus == "999" || !string.IsNullOrWhiteSpace(error_msg))
                {
                    var errorMsg = "Error desconocido";
                    if (!string.IsNullOrWhiteSpace(SolicitudSat.Mensaje)) errorMsg = SolicitudSat.Mensaje;
                    if (string.IsNullOrWhiteSpace(errorMsg)) errorMsg = error_msg;
                    if (errorMsg != null) errorMsg = errorMsg.Trim();
                    var message = new StringBuilder();
                    message.AppendFormat("Error solicitud RFC={0}, Id={1}, Acción={2}, Error: {3}", SolicitudSat.RFCSolicitante,
                        SolicitudSat.IdSolicitud, ExecuteAction, errorMsg);
                    var BitacoraBAL = new CLS_Bitacora();
                    BitacoraBAL.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Smart, message.ToString(), "SmartEngine");
                }
            }
            catch (Exception e)
            {
                Funciones.Log("SmartEngine. Error al guardar en bitácora: " + e.Message);
            }
        }
        #endregion
    }
}
