/*
 * Drives CFDI download requests through a status route, one step per request at a time: engine
 * walks every stored request, while Processing handles one given request and then pauses. For each
 * request the stored status is mapped to valEstatus, rutasolicitudesBAL.getNextStep picks an
 * action, and a switch calls the matching Execute method. Most Execute methods follow one pattern:
 * set statusA to the status on entry, decide statusN and mensaje inside try, then in finally
 * record a control row and save the request with statusN mapped back through
 * ConvertToEstatusSolicitudInfoSAT. statusA, statusN and mensaje are instance fields shared by
 * every step. When GralConfigInfo.EsDemo is set, the web service send and verify calls are
 * simulated, and download and extraction work from a configuration table and a local folder. Log
 * lines also serve as the progress text returned to ServerZero GeneralInfo requests once
 * ServerZeroConnect has run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Data;
using AuditaNET.Requester;
using System.Data.SqlClient;
using System.Windows.Forms;

using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;

using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using System.IO;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo;
using System.Net.NetworkInformation;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Per-step state lives in instance fields rather than in locals, so steps for different
    /// requests pass through the same fields one after another. Whatever one step leaves in
    /// statusA, statusN or mensaje is still there when the next step starts.
    /// </summary>
    public class CLS_smartEngineBAL
    {
        public  string idSolicitud { get; set; }
        /// <summary>
        /// Date range that BuildSolicitudSAT copies into a new child request. ExecutePreparar also
        /// passes it to IsValidDate, and ExecuteDividir sets it before each of its two
        /// ExecutePreparar calls. After a split it keeps the second half's range.
        /// </summary>
        public DateTime FechaInicialDateEdit { get; set; }
        public DateTime FechaFinalDateEdit { get; set; }

        /// <summary>
        /// These initializers build the data objects without a connection string. The string
        /// constructor replaces six of them with connected instances. envioSolicitudUsuario and
        /// RutaSolicitudInfo keep these defaults under every constructor, and the parameterless and
        /// callback constructors keep all of them.
        /// </summary>
        private CLS_Solicitud_BAL solicitudBAL = new CLS_Solicitud_BAL();
        private CLS_controlsolicitudBAL controlsolicitudBAL = new CLS_controlsolicitudBAL();
        private CLS_EnvioSolicitudUsuario envioSolicitudUsuario = new CLS_EnvioSolicitudUsuario();
        private CLS_SolicitudUsuario_BAL solicitudUsuarioBAL = new CLS_SolicitudUsuario_BAL();
        private CLS_rutasolicitudesBAL rutasolicitudesBAL = new CLS_rutasolicitudesBAL();
        private CLS_Verificacion_BAL VerificacionBAL = new CLS_Verificacion_BAL();
        private CLS_ImportacionCFDI_BAL ImportacionCFDIBAL = new CLS_ImportacionCFDI_BAL();
        private CLS_rutasolicitudesInfo RutaSolicitudInfo = new CLS_rutasolicitudesInfo();

        /// <summary>
        /// Status on entry to the current step. Most Execute methods set it first, from the
        /// request's EstatusAuditaNET, and it is written to the control row as estatusA.
        /// </summary>
        private CLS_EstatusInfo.valEstatus statusA;
        /// <summary>
        /// Status the current step routes to. It is written to the control row and, through
        /// ConvertToEstatusSolicitudInfoSAT, to the request. It is not reset between calls, so a
        /// step that leaves it unassigned records the value from the previous step. For example,
        /// ExecutePreparar never assigns it, so when ExecuteDividir calls it, its control rows
        /// carry Finalizado.
        /// </summary>
        private CLS_EstatusInfo.valEstatus statusN;
        /// <summary>
        /// Set by engine for each request, so after a pass it holds the action of the last request
        /// dispatched. Processing uses a local of the same name and leaves this field untouched.
        /// </summary>
        public CLS_AccionInfo.Acciones accion;

        /// <summary>
        /// Loaded once per constructor. GralConfigInfo supplies EsDemo and DownloadZipPath, which
        /// several steps read. The callback constructor does not load it, so those steps need one
        /// of the other constructors.
        /// </summary>
        private CLS_GeneralConfig_BAL GralConfigBAL;
        private CLS_GeneralConfig_Info GralConfigInfo;

        /// <summary>
        /// Result of the last web service verification. ExecuteVerificar clears it on entry, so its
        /// finally block only stores a verification produced during the same call.
        /// </summary>
        private CLS_VerificacionInfo iVerificacion;

        private string codigo = string.Empty;
        /// <summary>
        /// Text copied into the control row and often into the request's Mensaje. Like the status
        /// fields it carries over between steps: any path that sets no message records the text
        /// left by an earlier step.
        /// </summary>
        private string mensaje = string.Empty;

        private int i;

        /// <summary>
        /// Age limit in hours, measured from the request's FechaSolicitud. Past this limit
        /// ExecuteVerificar and ExecuteDeterminarFalla route an Aceptada or EnColaDescarga request
        /// to Vencida. The value 72 stays in force unless the string constructor reads HorasDeVida
        /// from the MonitorSAT file. Example: a request made 80 hours ago is 80 &gt; 72, so it
        /// becomes Vencida.
        /// </summary>
        private int hrsVida = 72;

        #region BackgroundCallBack Properties Events And Constructors
        /// <summary>
        /// Background callback source. It is set only by the callback constructor, and
        /// Callback_GralCallBack checks it before forwarding.
        /// </summary>
        private CLS_BackgroundCallBack _CallBack;

        public delegate void GralCallBack(Object sender, CLS_BackgroundResponseInfo e);
        /// <summary>
        /// Handler supplied by the form. Callback_GralCallBack invokes it with this instance as
        /// sender.
        /// </summary>
        private event GralCallBack _GralCallBack;
        public int ProjectId { get; set; }
        /// <summary>
        /// Connection string for the BAL objects. The string constructor sets it, and it is passed
        /// on to IsValidDate, StartProcessDowloadAutomatic (multi-company case) and
        /// ExtractionStartProcess. Under the other constructors it stays null.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Base folder for Log's daily file. If it is null, Path.Combine in Log throws and the
        /// message goes only to the console.
        /// </summary>
        public string ExecutionPath { get; set; }

        /// <summary>
        /// Builds the configuration objects only. GetGeneralConfigInfo runs on a second, separate
        /// instance, and all data objects keep their unconnected defaults while hrsVida stays 72.
        /// </summary>
        public CLS_smartEngineBAL()
        {
            GralConfigBAL = new CLS_GeneralConfig_BAL();
            GralConfigInfo = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
        }

        /// <summary>
        /// Looks up the project by id, builds a SQL connection string from its server, user,
        /// password and database, and hands it only to ImportacionCFDIBAL. The other data objects
        /// and the ConnectionString property stay unset.
        /// </summary>
        public CLS_smartEngineBAL(int id)
        {
            GralConfigBAL = new CLS_GeneralConfig_BAL();
            GralConfigInfo = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();

            var Proy = CLS_Solicitud_DAL.GetProjectInfoById(id);
            var Conn = SqlHelper.BuildSQLConnectionString(Proy.EbookServer, Proy.EbookUser, Proy.EstuderPassword, Proy.EbookDatabase);
            ImportacionCFDIBAL = new CLS_ImportacionCFDI_BAL() { ConnectionString = Conn };
        }

        /// <summary>
        /// The fully wired constructor. The same connection string goes to the request, control,
        /// user-request, route, configuration, import and verification objects, and the
        /// configuration is then read through that connection. Nothing here catches exceptions, so
        /// a failing configuration read or MonitorSAT file load propagates out of the constructor.
        /// </summary>
        public CLS_smartEngineBAL(string ConnectionString)
        {
            solicitudBAL            = new CLS_Solicitud_BAL()           { ConnectionString = ConnectionString };
            controlsolicitudBAL     = new CLS_controlsolicitudBAL()     { ConnectionString = ConnectionString };
            solicitudUsuarioBAL     = new CLS_SolicitudUsuario_BAL()    { ConnectionString = ConnectionString };
            rutasolicitudesBAL      = new CLS_rutasolicitudesBAL()      { ConnectionString = ConnectionString };

            GralConfigBAL           = new CLS_GeneralConfig_BAL()       { ConnectionString = ConnectionString };
            GralConfigInfo          = GralConfigBAL.GetGeneralConfigInfo();

            ImportacionCFDIBAL      = new CLS_ImportacionCFDI_BAL()     { ConnectionString = ConnectionString };
            VerificacionBAL         = new CLS_Verificacion_BAL()        { ConnectionString = ConnectionString };

            // Reads the monitor file named in the application settings. Its HorasDeVida replaces
            // the 72-hour default, and every vencida check made by this instance uses it.
            MonitorSAT mTemp = MonitorSAT.LoadFromFile(Properties.Settings.Default.ConfigMonitorSatFileName);
            hrsVida = mTemp.Configuracion.HorasDeVida;

            // The parameter has the same name as the property, so the this qualifier is needed
            // here. Without it the assignment would set the parameter to itself and leave the
            // property null.
            this.ConnectionString = ConnectionString;
        }

        /// <summary>
        /// Forwards background progress to a form. It subscribes to the callback source's
        /// GralCallBack event and turns on _ExecuteInForm, which Callback_GralCallBack requires
        /// before forwarding. No configuration or connection is set up, so GralConfigInfo stays
        /// null here.
        /// </summary>
        public CLS_smartEngineBAL(CLS_BackgroundCallBack callBack, GralCallBack gralCallBack)
        {
            _CallBack = callBack;
            _CallBack.GralCallBack += Callback_GralCallBack;
            _ExecuteInForm = true;
            _GralCallBack = gralCallBack;
        }

        /// <summary>
        /// Reads StepCustom with as string, which yields null for a non-string value. A null switch
        /// value matches no case and takes the default branch. Responses tagged CONTROLARDESDEAQUI
        /// are swallowed here; every other response is forwarded to the form handler, but only when
        /// a callback source exists and _ExecuteInForm is true.
        /// </summary>
        private void Callback_GralCallBack(Object sender, CLS_BackgroundResponse e)
        {
            var stepCustom  = e.Response.StepCustom as string;

            switch (stepCustom)
            {
                case "CONTROLARDESDEAQUI":
                {
                    break;
                }
                default:
                {
                    if (_CallBack != null && _ExecuteInForm)
                        _GralCallBack(this, e.Response);
                    break;
                }
            }
        }
        #endregion

        #region ServerZero Properties And Handlers
        private CLS_ServerZeroClient _SZClient;
        /// <summary>
        /// Last message Log stored with IsFeedBack true, already trimmed. SZCliente_OnResquest
        /// sends it as the Description of GeneralInfo replies, so it shows the latest INICIA,
        /// FINALIZA or FALLA line of a download, extraction or import.
        /// </summary>
        private string _ServerZeroFeedBack;
        /// <summary>
        /// Set to true only by the callback constructor; Callback_GralCallBack forwards responses
        /// only while it is true.
        /// </summary>
        private bool _ExecuteInForm;
        public string ServerZeroResult;

        /// <summary>
        /// Registers this engine with the ServerZero host named in the settings. A blank or
        /// whitespace Id is replaced by a fixed GUID string in Id, but Alias uses the raw value, so
        /// a blank Id gives an Alias that starts with the separator. A failure is logged with
        /// IsFeedBack false so it does not overwrite the progress text, and it is not rethrown.
        /// </summary>
        public void ServerZeroConnect(string Id, string TipoEjecicion)
        {
            try
            {
                var _CSZClient_Info = new CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Smart",
                    Description = "Proceso para " + TipoEjecicion,
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "00000000-0000-0000-0000-000000000000" : Id,
                    Monitorable = true,
                    Alias = Id + "|" + TipoEjecicion
                };

                _SZClient = new CLS_ServerZeroClient(_CSZClient_Info);
                // The request handler is attached before Connect, so a request that arrives right
                // after the connection opens already has a handler.
                _SZClient.OnResquest += SZCliente_OnResquest;
                _SZClient.Connect(Properties.Settings.Default.ServerZeroHostName, 3600, 1000);
            }
            catch (Exception e)
            {
                Log("ServerZeroConnect: " + e.Message, false);
            }
        }

        /// <summary>
        /// Does nothing if ServerZeroConnect never created a client. Any exception from Disconnect
        /// is discarded.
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
            catch { } //no tiene que hacerlo nada
        }

        /// <summary>
        /// Answers every incoming request with a response carrying the same Id. Only GeneralInfo
        /// sets OK and the Description (the current feedback text); other request types get the
        /// response with its default fields. Each request is also written to the global log before
        /// the reply is sent.
        /// </summary>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                var TheResponse = new CLS_ServerZeroClient.Response(e.Id);

                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.GeneralInfo:
                    {
                        TheResponse.OK = true;
                        TheResponse.Description = _ServerZeroFeedBack;
                        break;
                    }
                }

                
                Global.Funciones.Log("SZCliente_OnResquest   : " + e.Id + " | " + _ServerZeroFeedBack + " | " + e.Data, "Cliente_OnResquest");
                sender.SendResponse(TheResponse);
            }
            catch (Exception Errex)
            {
                // A failure while building or sending the reply is logged without feedback, so the
                // progress text stays unchanged.
                Log("SZCliente_OnResquest: " + Errex.Message, false);
            }
        }
        #endregion

        /// <summary>
        /// One pass over every request returned by GetSolicitudInfo, with each request advanced by
        /// at most one step. A full route therefore takes many passes. There is no pause between
        /// requests. An exception from any step ends the rest of the pass and is discarded without
        /// logging.
        /// </summary>
        public  void engine()
        {
            try
            {
                var solcicitudesInfo    = new List<CLS_SolicitudInfo>();
                var solicitudesSAT      = solicitudBAL.GetSolicitudInfo();

                foreach (CLS_SolicitudInfo solicitud in solicitudesSAT)
                {
                    // Any request status that has no valEstatus counterpart arrives here as
                    // Desconocido, and getNextStep decides the action for that value as for any
                    // other.
                    accion = rutasolicitudesBAL.getNextStep(ConvertToEstatusAuditaNet(solicitud.EstatusAuditaNET));

                    // Unlike Processing, this switch has no Detener case, so when getNextStep
                    // returns Detener the request is left unchanged in this pass.
                    switch (accion)
                    {
                        case CLS_AccionInfo.Acciones.Nada:                      { break; }
                        case CLS_AccionInfo.Acciones.Preparar:                  { ExecutePreparar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Enviar:                    { ExecuteEnviar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Dividir:                   { ExecuteDividir(solicitud); break; }
                        case CLS_AccionInfo.Acciones.MarcarDetenido:            { ExecuteMarcarDetenido(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Reintentar:                { ExecuteReintentar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Verificar:                 { ExecuteVerificar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.IntentarNuevo:             { ExecuteIntentarNuevo(solicitud); break; }
                        case CLS_AccionInfo.Acciones.DeterminarError:           { ExecuteDeterminarError(solicitud); break; }
                        case CLS_AccionInfo.Acciones.PrepararDescarga:          { ExecutePrepararDescarga(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Esperar:                   { ExecuteEsperar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Descargar:                 { ExecuteDescargar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.ValidarAvance:             { ExecuteValidarAvance(solicitud); break; }
                        case CLS_AccionInfo.Acciones.DeterminarFalla:           { ExecuteDeterminarFalla(solicitud); break; }
                        case CLS_AccionInfo.Acciones.MarcarDescargada:          { ExecuteMarcarDescargada(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Extraer:                   { ExecuteExtraer(solicitud); break; }
                        case CLS_AccionInfo.Acciones.ValidarAvanceExtraccion:   { ExecuteValidarAvanceExtraccion(solicitud); break; }
                        case CLS_AccionInfo.Acciones.DeterminarFallaExtraccion: { ExecuteDeterminarFallaExtraccion(solicitud); break; }
                        case CLS_AccionInfo.Acciones.ReintentarDescarga:        { ExecuteReintentarDescarga(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Importar:                  { ExecuteImportar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.MarcarExtraido:            { ExecuteMarcarExtraido(solicitud); break; }
                        case CLS_AccionInfo.Acciones.ValidarImportacion:        { ExecuteValidarImportancion(solicitud); break; }
                        case CLS_AccionInfo.Acciones.DeterminarFallaImportacion:{ ExecuteDeterminarFallaImportacion(solicitud); break; }
                        case CLS_AccionInfo.Acciones.MarcarImportado:           { ExecuteMarcarImportado(solicitud); break; }
                        case CLS_AccionInfo.Acciones.Terminar:                  { ExecuteTerminar(solicitud); break; }
                        case CLS_AccionInfo.Acciones.ReintentarExtraccion:      { ExecuteReintentarExtraccion(solicitud); break; }
                        case CLS_AccionInfo.Acciones.ReintentarImportacion:     { ExecuteReintentarImportacion(solicitud); break; }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Runs one step for one request and then waits 300 ms. Exceptions are written to the
        /// console and not rethrown, so a caller looping over requests keeps going after a failed
        /// step.
        /// </summary>
        public void Processing(CLS_SolicitudInfo SolicitudSat)
        {
            try 
            { 
                CLS_AccionInfo.Acciones accion = rutasolicitudesBAL.getNextStep(ConvertToEstatusAuditaNet(SolicitudSat.EstatusAuditaNET));

                switch (accion)
                {
                    case CLS_AccionInfo.Acciones.Nada:                      { break; }
                    case CLS_AccionInfo.Acciones.Preparar:                  { ExecutePreparar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Enviar:                    { ExecuteEnviar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Dividir:                   { ExecuteDividir(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.MarcarDetenido:            { ExecuteMarcarDetenido(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Reintentar:                { ExecuteReintentar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Verificar:                 { ExecuteVerificar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.IntentarNuevo:             { ExecuteIntentarNuevo(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.DeterminarError:           { ExecuteDeterminarError(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.PrepararDescarga:          { ExecutePrepararDescarga(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Esperar:                   { ExecuteEsperar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Descargar:                 { ExecuteDescargar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.ValidarAvance:             { ExecuteValidarAvance(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.DeterminarFalla:           { ExecuteDeterminarFalla(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.MarcarDescargada:          { ExecuteMarcarDescargada(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Extraer:                   { ExecuteExtraer(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.ValidarAvanceExtraccion:   { ExecuteValidarAvanceExtraccion(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.DeterminarFallaExtraccion: { ExecuteDeterminarFallaExtraccion(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.ReintentarExtraccion:      { ExecuteReintentarExtraccion(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.ReintentarDescarga:        { ExecuteReintentarDescarga(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Detener:                   { ExecuteDetener (SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.Importar:                  { ExecuteImportar(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.MarcarExtraido:            { ExecuteMarcarExtraido(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.ValidarImportacion:        { ExecuteValidarImportancion(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.MarcarImportado:           { ExecuteMarcarImportado(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.DeterminarFallaImportacion:{ ExecuteDeterminarFallaImportacion(SolicitudSat); break; }
                    case CLS_AccionInfo.Acciones.ReintentarImportacion:     { ExecuteReintentarImportacion(SolicitudSat);break; }
                    case CLS_AccionInfo.Acciones.Terminar:                  { ExecuteTerminar(SolicitudSat); break; }
                }

                // The wait runs only when the step returned normally; after an exception the catch
                // skips it.
                Thread.Sleep(300);
            }
            catch (Exception ex)
            {
                Console.WriteLine("Processing: " + ex.Message);
            }
        }

        /// <summary>
        /// Creates one child request when IsValidDate returns 0 for the range in
        /// FechaInicialDateEdit and FechaFinalDateEdit. Any other return saves nothing and produces
        /// no message. The source request itself is not saved here, so its status only changes when
        /// the caller saves it. A control row is written in every case with resultado Finalizado
        /// and the source request's CodEstatus.
        /// </summary>
        public void ExecutePreparar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                int estatus = 0;
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                var solicitudUsuario = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);

                if (Global.Funciones.EsMultiEmpresa())
                {
                    estatus = envioSolicitudUsuario.IsValidDate(FechaInicialDateEdit, FechaFinalDateEdit, solicitudUsuario, ConnectionString);
                }
                else
                {
                    estatus = envioSolicitudUsuario.IsValidDate(FechaInicialDateEdit, FechaFinalDateEdit, solicitudUsuario, ConnectionString);
                }

                if (estatus == 0)
                {
                    // BuildSolicitudSAT reads the two date properties, so callers must set them
                    // before calling this method, as ExecuteDividir does.
                    solicitudBAL.Save(BuildSolicitudSAT(solicitudInfoSAT));
                }
            }
            catch(Exception ex)
            {
                // The exception text becomes mensaje, and the finally block still writes the
                // control row, so a failed preparation is recorded but not rethrown.
                mensaje = ex.Message;
            }
            finally
            {
                // Fecha is rebuilt from the sortable "s" text, which drops fractional seconds.
                // Example: 10:15:30.789 becomes 10:15:30. Every control row in this class builds
                // its time the same way.
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Preparar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = "Finalizado",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Sends the request to the web service and routes on the returned CodEstatus. Outside demo
        /// mode SendRequestWSSAT receives the request by ref and its return value becomes mensaje,
        /// but the switch replaces that text for the accepted codes. Demo mode fakes the accepted
        /// code and a fresh IdSolicitud. The request is saved in finally with the routed status,
        /// and its control row records one attempt.
        /// </summary>
        public void ExecuteEnviar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                if (!GralConfigInfo.EsDemo)
                {
                    // The round trip through the "s" format trims both dates to whole seconds
                    // before they are sent. Example: 12:00:00.500 becomes 12:00:00.
                    solicitudInfoSAT.FechaInicial   = Convert.ToDateTime(solicitudInfoSAT.FechaInicial.ToString("s"));
                    solicitudInfoSAT.FechaFinal     = Convert.ToDateTime(solicitudInfoSAT.FechaFinal.ToString("s"));
                    mensaje = CLS_SATWSProcess.SendRequestWSSAT(ref solicitudInfoSAT, TipoDescargaMasivaTerceros.CFDI);
                }
                else
                {
                    solicitudInfoSAT.CodEstatus = "5000";
                    solicitudInfoSAT.IdSolicitud = Guid.NewGuid().ToString();
                }
                // A 1.5 second pause after every send, demo included, before the code is read.
                Thread.Sleep(1500);

                // 5000 routes to Aceptada, and 5002 or 5005 to PorDividir, which sends the request
                // to ExecuteDividir on a later step. Any other code throws, so the catch records
                // Detenido with the message Solicitud no enviada.
                switch (solicitudInfoSAT.CodEstatus)
                {
                    case "5000":
                        statusN = valEstatus.Aceptada;
                        mensaje = "Solicitud Enviada Correctamente";
                        break;
                    case "5002":
                    case "5005":
                        statusN = valEstatus.PorDividir;
                        mensaje = "Solicitud Dividida";
                        break;
                    default:
                        throw new Exception("Solicitud no enviada");
                }
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.Detenido;
            }
            finally
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Enviar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                // The request is saved with its new status before the control row, so if the
                // control save fails the request still shows the new status.
                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Replaces one request with two children covering its range, each created through
        /// ExecutePreparar, and marks the original Finalizado. Ranges of at least one whole day use
        /// the day halving described below; shorter ranges are split by hours. ExecutePreparar
        /// catches its own failures, so a child that fails validation or saving does not stop this
        /// method and the original is still marked Finalizado.
        /// </summary>
        public void ExecuteDividir(CLS_SolicitudInfo solicitudInfoSAT)
        {
            DateTime fechaInicio = default(DateTime);
            DateTime fechaFin = default(DateTime);

            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                // statusN is set before the split. ExecutePreparar leaves it untouched, so the
                // children's Preparar control rows also carry Finalizado.
                statusN = valEstatus.Finalizado;

                DateTime fechaInicioSAT = Convert.ToDateTime(solicitudInfoSAT.FechaInicial);
                DateTime fechaFinSAT    = Convert.ToDateTime(solicitudInfoSAT.FechaFinal);
                // span.Days counts whole days only; a span of 20 hours gives 0 and takes the hour
                // branch below.
                TimeSpan span           = fechaFinSAT - fechaInicioSAT;
                int Days                = span.Days;

                if (Days > 0)
                {
                    // Halves whole-day ranges. For a range from S to S+10 days, Days becomes 5:
                    // the first part runs from S to S+5 days and the second from S+5 days plus one
                    // second to S+10 days. A one-day span keeps Days at 1, giving S..S and S+1s..end.
                    // span.Days truncates, so 1.5 days counts as 1.
                    if (Days >= 2) { Days = Days / 2; };
                    for (int fecha = 0; fecha <= 1; fecha++)
                    {
                        if (fecha == 0)
                        {
                            fechaInicio = Convert.ToDateTime(fechaInicioSAT.ToString("s"));
                            fechaFin = Convert.ToDateTime(fechaFinSAT.AddDays(-Days));
                        }
                        else
                        {
                            // The second half starts one second after the first half's end, so the
                            // two halves do not share a boundary instant.
                            fechaInicio = Convert.ToDateTime(fechaFin.AddSeconds(1).ToString("s"));
                            fechaFin    = Convert.ToDateTime(fechaFinSAT);
                        }

                        // Each pass sets the range that BuildSolicitudSAT will copy into the child
                        // before ExecutePreparar runs.
                        FechaInicialDateEdit = fechaInicio;
                        FechaFinalDateEdit = fechaFin;

                        ExecutePreparar(solicitudInfoSAT);
                    }
                }
                else
                {
                    // Half of the total span in hours, fractions included. Example: a 10-hour
                    // range gives 5, so the first child runs from the start to 5 hours before the
                    // end and the second from one second after that to the end. Here the second
                    // start keeps any fractional seconds, because it is not passed through the "s"
                    // format.
                    var corteHoras = span.TotalHours / 2;
                    for (int fecha = 0; fecha <= 1; fecha++)
                    {
                        if (fecha == 0)
                        {
                            fechaInicio = Convert.ToDateTime(fechaInicioSAT.ToString("s"));
                            fechaFin = Convert.ToDateTime(fechaFinSAT.AddHours(-corteHoras));
                        }
                        else
                        {
                            fechaInicio = Convert.ToDateTime(fechaFin.AddSeconds(1));
                            fechaFin = Convert.ToDateTime(fechaFinSAT);
                        }

                        FechaInicialDateEdit = fechaInicio;
                        FechaFinalDateEdit = fechaFin;

                        ExecutePreparar(solicitudInfoSAT);
                    }
                }

                mensaje = "Solciitud Dividida";


            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.Detenido;
            }
            finally
            {
                // The control row for a split stores an empty codigo instead of the request's
                // CodEstatus.
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Dividir,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = "Finalizado",
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = "",
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Asks the web service for the request's state and maps the status it writes back into the
        /// request. Outside demo mode, VerifyRequestWSSAT gets the request by ref and updates
        /// EstatusAuditaNET, and its returned verification supplies the message for rejections and
        /// errors. In demo mode the switch value is fixed, so only the Terminada branch runs, and
        /// it assigns a fresh IdSolicitud. Any exception leads to Error.
        /// </summary>
        public void ExecuteVerificar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                iVerificacion = null;
                if(!GralConfigInfo.EsDemo)
                { 
                    statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                    iVerificacion = CLS_SATWSProcess.VerifyRequestWSSAT(ref solicitudInfoSAT);
                    // Only Terminada, EnProceso, Rechazada and Aceptada are routed. Any other
                    // written-back status throws with the verification message, and the catch
                    // turns that into Error.
                    switch (solicitudInfoSAT.EstatusAuditaNET)
                    {
                        case CLS_SolicitudInfo.Estatus.Terminada:
                            statusN = valEstatus.Terminada;
                            mensaje = "Solicitud Terminada";
                            break;
                        case CLS_SolicitudInfo.Estatus.EnProceso:
                            statusN = valEstatus.EnProceso;
                            mensaje = "La solicitud aun esta en proceso";
                            // An extra one-second pause only while the service still reports the
                            // request as in process, which spaces out repeated polls.
                            Thread.Sleep(1000);
                            break;
                        case CLS_SolicitudInfo.Estatus.Rechazada:
                            statusN = valEstatus.Rechazada;
                            mensaje = iVerificacion.Mensaje;
                            break;
                        case CLS_SolicitudInfo.Estatus.Aceptada:
                            // An accepted request older than hrsVida hours becomes Vencida.
                            // Otherwise it stays Aceptada and mensaje keeps its earlier text.
                            // Example: with hrsVida 72, a request made 73 hours ago is 73 > 72, so
                            // it becomes Vencida.
                            if ((System.DateTime.Now - solicitudInfoSAT.FechaSolicitud).TotalHours > hrsVida)
                            {
                                statusN = valEstatus.Vencida;
                                mensaje = "La solicitud se ha vencido";
                            }
                            else
                                statusN = valEstatus.Aceptada;
                            break;
                        default:
                            throw new Exception(iVerificacion.Mensaje);
                    }
                }
                else
                {
                    statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                    switch (CLS_SolicitudInfo.Estatus.Terminada)
                    {
                        case CLS_SolicitudInfo.Estatus.Terminada:
                            statusN = valEstatus.Terminada;
                            mensaje = "Solicitud Terminada";
                            solicitudInfoSAT.IdSolicitud = Guid.NewGuid().ToString(); 
                            break;
                        case CLS_SolicitudInfo.Estatus.EnProceso:
                            statusN = valEstatus.EnProceso;
                            mensaje = "La solicitud aun esta en proceso";
                            break;
                        case CLS_SolicitudInfo.Estatus.Rechazada:
                            statusN = valEstatus.Rechazada;
                            mensaje = solicitudInfoSAT.Mensaje;
                            break;
                        case CLS_SolicitudInfo.Estatus.Aceptada:
                            if ((System.DateTime.Now - solicitudInfoSAT.FechaSolicitud).TotalHours > hrsVida)
                            {
                                statusN = valEstatus.Vencida;
                                mensaje = solicitudInfoSAT.Mensaje;
                            }
                            break;
                        default:
                            throw new Exception("Solicitud No Contestada");
                    }

                // Pause of 1.5 s, only in demo mode, because it sits inside the demo branch.
                Thread.Sleep(1500);
                }
            }
            catch(Exception ex)
            {
                statusN = valEstatus.Error;
                mensaje = ex.Message;
            }
            finally 
            {
                // Repeated polls reuse the control row already recorded with EnProceso for this
                // request, if one exists, instead of adding a new row each time. A new row with
                // one attempt is built only when none is found.
                CLS_controlsolicitudInfo controlsolicitudSAT = controlsolicitudBAL.GetLastControlSolicitudInfowithEstatus(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, valEstatus.EnProceso);
                if (controlsolicitudSAT == null)
                {
                    controlsolicitudSAT = new CLS_controlsolicitudInfo
                    {
                        idsolicitud = solicitudInfoSAT.IdSolicitud,
                        idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                        accion = CLS_AccionInfo.Acciones.Verificar,
                        estatusA = statusA,
                        estatusN = statusN,
                        resultado = solicitudInfoSAT.CodEstatus,
                        Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                        intentos = 1,
                        encola = 0,
                        codigo = solicitudInfoSAT.CodEstatus,
                        mensaje = mensaje
                    };
                }
                else
                {
                    // On a reused row only intentos grows. Its accion, statuses and mensaje stay
                    // as they were first recorded, so the current statusN reaches the request but
                    // not this row.
                    controlsolicitudSAT.intentos += 1;
                }

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                controlsolicitudBAL.Save(controlsolicitudSAT);
                
                // iVerificacion is only assigned in the non-demo path. It is cleared at the start
                // of each call.
                if (iVerificacion != null)
                {
                    // A verification code other than 5000 is copied onto the request together with
                    // mensaje, so ExecuteDeterminarError can route on it later. A 5000 result
                    // leaves the request's code and message as they were.
                    if (iVerificacion.CodEstatus != "5000")
                    {
                        solicitudInfoSAT.CodEstatus = iVerificacion.CodEstatus;
                        solicitudInfoSAT.Mensaje = mensaje;
                    }

                    VerificacionBAL.SaveVerificacionInfo(iVerificacion);
                }

                // The request is saved last, after the control row and the verification, so the
                // written-back status and any copied code are stored together.
                solicitudBAL.Save(solicitudInfoSAT);
            }
        }
        
        public void ExecuteReintentar(CLS_SolicitudInfo solicitudInfoSAT)
        {
        }
        
        /// <summary>
        /// Routes a request on its stored CodEstatus. 5002 and 5005 send it to PorDividir; any
        /// other code throws, so the catch records Detenido with the message Solicitud No Lograda.
        /// In both cases mensaje is also copied into the request's Mensaje before saving.
        /// </summary>
        public void ExecuteDeterminarError(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                switch (solicitudInfoSAT.CodEstatus)
                {
                    case "5002":
                    case "5005":
                        statusN = valEstatus.PorDividir;
                        mensaje = "Se ha dividido la solicitud";
                        break;
                    default:
                        throw new Exception("Solicitud No Lograda");
                }
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.Detenido;
            }
            finally
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.DeterminarError,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Sends the request back to PorDividir on both paths, so the next step for it is decided
        /// from that status, typically a split.
        /// </summary>
        public void ExecuteIntentarNuevo(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.PorDividir;
                mensaje = "La solicitud se ha dividido";
            }
            catch
            {
                statusN = valEstatus.PorDividir;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.IntentarNuevo,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Queues the request for download by moving it to EnColaDescarga. No check is made here;
        /// ExecuteEsperar checks the environment afterwards.
        /// </summary>
        public void ExecutePrepararDescarga(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.EnColaDescarga;
                mensaje = "Se esta preparando la descarga";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.PrepararDescarga,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Checks the environment before a download. If no network is reported, CodEstatus becomes
        /// 1001; if drive C has 1000 bytes or less free, it becomes 1002. Either case ends in
        /// DescargaFallida. The network is checked first, so with both problems the code is 1001.
        /// ExecuteDeterminarFalla later reads these codes from the control row to decide on a
        /// retry.
        /// </summary>
        public void ExecuteEsperar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                // GetIsNetworkAvailable reports whether any network interface is up. It does not
                // test whether a particular host can be reached.
                bool isOn = NetworkInterface.GetIsNetworkAvailable();
                // DriveInfo can fail when drive C is missing or not ready. That failure lands in
                // the catch without a code being set, so CodEstatus keeps its earlier value.
                DriveInfo cDrive = new DriveInfo("C");

                if (isOn)
                {
                    // AvailableFreeSpace is in bytes, so this threshold is 1000 bytes.
                    if (cDrive.AvailableFreeSpace > 1000)
                    {
                        statusN = valEstatus.PorDescargar;
                    }
                    else
                    {
                        solicitudInfoSAT.CodEstatus = "1002";
                        throw new Exception("No hay suficiente espacio disponible en memoria");
                    }
                }
                else 
                {
                    solicitudInfoSAT.CodEstatus = "1001";
                    throw new Exception("Conexion a intenet no disponible"); 
                }
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.DescargaFallida;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Esperar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                // The success path sets no message, so on success mensaje is whatever the previous
                // step left. It is copied into the request only when the code is not 5000. For
                // example, a request still carrying 1001 from an earlier failure gets the leftover
                // text here.
                if (solicitudInfoSAT.CodEstatus != "5000") { solicitudInfoSAT.Mensaje = mensaje; };
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Only marks the request Descargando. The actual download happens in ExecuteValidarAvance,
        /// which the route is expected to choose next.
        /// </summary>
        public void ExecuteDescargar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.Descargando;
                mensaje = "En proceso de descarga";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.DescargaFallida;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Descargar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Performs the download. The INICIA, FINALIZA and FALLA lines are logged as feedback, so
        /// ServerZero GeneralInfo replies show the current download. Outside demo mode
        /// StartProcessDowloadAutomatic returns the new status. In demo mode a configuration table
        /// gives a URL, and the zip is saved under the Metadatos folder as IdSolicitud.zip. Success
        /// sets CodEstatus to 5000; a failure sets DescargaFallida and leaves the code as it was.
        /// </summary>
        public void ExecuteValidarAvance(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                Log(string.Format("INICIA DESCARGA   : {0} | {1}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud));
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                if (!GralConfigInfo.EsDemo)
                {
                    CLS_DescargaCFDI_BAL DescargaCFDIBAL = new CLS_DescargaCFDI_BAL();

                    // In multi-company mode the instance's ConnectionString is used; otherwise the
                    // global CONN_STRING_BOOK is used.
                    if (Global.Funciones.EsMultiEmpresa())
                    { statusN = DescargaCFDIBAL.StartProcessDowloadAutomatic(solicitudInfoSAT, ConnectionString); }
                    else
                    { statusN = DescargaCFDIBAL.StartProcessDowloadAutomatic(solicitudInfoSAT, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK); }

                    mensaje = "Descargando Paquetes";
                }
                else
                {
                    string Ruta_Final = string.Empty;
                    envioSolicitudUsuario.ExecutionPath = Application.StartupPath;
                    DataTable config = new DataTable();

                    Thread.Sleep(100);
                    // DownloadConfig runs before LoadFileConfig, so the table is read from the
                    // freshly downloaded configuration.
                    envioSolicitudUsuario.DownloadConfig();

                    config = envioSolicitudUsuario.LoadFileConfig();

                    // A path containing ":\" is treated as drive-qualified and used as it is. Any
                    // other path is joined under the startup folder. Example: "Descargas" becomes
                    // StartupPath\Descargas\Metadatos\..., while "D:\Descargas" stays at
                    // D:\Descargas\Metadatos\...
                    int endpath = GralConfigInfo.DownloadZipPath.IndexOf(@":\");
                    if (config == null || config.Rows.Count <= 0) throw new Exception("No se encontro la ruta de descarga");

                    // Picks the configuration rows whose range covers the request's whole range.
                    // The dates are written into the filter with DateTime's default ToString. If
                    // no row matches, row[0] below throws, and the catch records DescargaFallida.
                    DataRow[] row = config.Select(string.Format("FechaInicial<='{0}' AND FechaFinal >= '{1}'",
                                                                  solicitudInfoSAT.FechaInicial, solicitudInfoSAT.FechaFinal));

                    if (endpath < 0)
                        Ruta_Final = Path.Combine(Application.StartupPath,
                                       GralConfigInfo.DownloadZipPath,
                                       string.Format(@"Metadatos\Importacion xml\FacturasEmitidas\XML\{0}", solicitudInfoSAT.IdSolicitud));
                    else
                        Ruta_Final = Path.Combine(GralConfigInfo.DownloadZipPath,
                                       string.Format(@"Metadatos\Importacion xml\FacturasEmitidas\XML\{0}", solicitudInfoSAT.IdSolicitud));

                    envioSolicitudUsuario.DownloadFile(row[0]["UrlXmls"].ToString(), Ruta_Final, solicitudInfoSAT.IdSolicitud + ".zip");

                    statusN = valEstatus.Descargada;
                    mensaje = "Descargando Paquetes";
                }
                // Reached only when both branches succeed. It overwrites any earlier 1001 or 1002,
                // so later failure checks no longer see an environment code.
                solicitudInfoSAT.CodEstatus = "5000";

                Log(string.Format("FINALIZA DESCARGA : {0} | {1}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud));
            }
            catch (Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.DescargaFallida;
                Log(string.Format("FALLA DESCARGA    : {0} | {1} | {2}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud, ex.Message));
            }
            finally
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.ValidarAvance,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Decides what follows a failed download from the estatusA of the last control row, not
        /// from the request's current status. EnColaDescarga is retried until the request is older
        /// than hrsVida, then becomes Vencida. Descargando follows the attempt rule below. Any
        /// other status, a missing row, or an unlisted code throws, and the catch records
        /// DetenidoPorSAT. In every case mensaje is copied into the request.
        /// </summary>
        public void ExecuteDeterminarFalla(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                // If this lookup returns null, reading estatusA throws and the catch records
                // DetenidoPorSAT.
                CLS_controlsolicitudInfo lastcontrol = controlsolicitudBAL.GetLastControlSolicitudInfo(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud);

                switch (lastcontrol.estatusA)
                {
                    // The default label is listed first, but C# matches switch labels by value,
                    // not by order, so the two named cases below still take priority.
                    default:
                    {
                        throw new Exception("Estatus de control no valido");
                    }
                    case valEstatus.EnColaDescarga:
                    {
                        if ((System.DateTime.Now - solicitudInfoSAT.FechaSolicitud).TotalHours > hrsVida)
                        {
                            statusN = valEstatus.Vencida;
                            mensaje = "La solicitud se ha vencido";
                            }
                        else
                        {
                            statusN = valEstatus.EnColaDescarga;
                            mensaje = "Reintentando descargar";
                            }
                        break;
                    }
                    case valEstatus.Descargando:
                    {
                        // Up to two attempts in Descargando, the last code decides the route.
                        // After that the request is split. A code outside the listed cases stops
                        // the request as DetenidoPorSAT.
                        if (controlsolicitudBAL.GetCantidadDeIntentos(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, lastcontrol.estatusA) <= 2)
                        {
                            switch (lastcontrol.codigo)
                            {
                                case "1001":
                                case "1002":
                                    statusN = valEstatus.EnColaDescarga;
                                    mensaje = "Reintentando descargar";
                                    break;
                                case "5007":
                                case "5004":
                                case "5008":
                                    statusN = valEstatus.PorDividir;
                                    mensaje = "La solicitud se ha dividido";
                                    break;
                                default:
                                    throw new Exception("Codigo de control no valido");
                            } 
                        }
                        else
                        {
                            statusN = valEstatus.PorDividir;
                            mensaje = "La solicitud se ha dividido";
                        } 
                        break;
                    }
                }
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.DetenidoPorSAT; 
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.DeterminarFalla,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Puts the request back in EnColaDescarga on both paths, so the queue and environment
        /// checks run again.
        /// </summary>
        public void ExecuteReintentarDescarga(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.EnColaDescarga;
                mensaje = "Reintentando la descarga";
            }
            catch(Exception ex)
            {
                statusN = valEstatus.EnColaDescarga;
                mensaje = ex.Message;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.ReintentarDescarga,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Ends a request that cannot be completed: its user request is saved as Detenido and the
        /// request itself as Finalizado. The user request is loaded and saved inside finally,
        /// before the control row and the request. If that lookup or save throws, the exception
        /// leaves this method and the request is not saved.
        /// </summary>
        public void ExecuteDetener(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.Finalizado;
                mensaje = "No se puede completar la solicitud";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
            }
            finally 
            {
                CLS_SolicitudUsuario_Info solUsuario = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                solUsuario.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                solicitudUsuarioBAL.Save(solUsuario);

                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Detener,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Moves a downloaded request to PorExtraer, which leads the route to the extraction steps.
        /// </summary>
        public void ExecuteMarcarDescargada(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.PorExtraer;
                mensaje = "Paquetes descargados";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.ExtraccionFallida;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.MarcarDescargada,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Only marks the request Extrayendo. The extraction itself runs in
        /// ExecuteValidarAvanceExtraccion.
        /// </summary>
        public void ExecuteExtraer(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.Extrayendo;
                mensaje = "En proceso de extraccion";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.ExtraccionFallida;
            }
            finally 
            {
                // The control row is recorded under the Extraer action.
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Extraer,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Extracts the downloaded zip. Outside demo mode a new local ImportacionCFDIBAL hides the
        /// connected field, so the connection reaches ExtractionStartProcess only as the
        /// ConnectionString argument. In demo mode the configuration is only loaded, not
        /// downloaded, and the zip in the Metadatos folder is extracted. Success sets CodEstatus to
        /// 5000; a failure sets 1003 and ExtraccionFallida. Start, end and failure lines are logged
        /// as feedback.
        /// </summary>
        public void ExecuteValidarAvanceExtraccion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                Log(string.Format("INICIA EXTRACCION    : {0} | {1}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud));
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                if (!GralConfigInfo.EsDemo)
                {
                    CLS_ImportacionCFDI_BAL ImportacionCFDIBAL = new CLS_ImportacionCFDI_BAL();
                    statusN = ImportacionCFDIBAL.ExtractionStartProcess(solicitudInfoSAT, ConnectionString);
                    mensaje = "Extrayendo paquetes";
                }
                else
                {
                    string Ruta_Final = string.Empty;

                    // Demo extraction takes its ExecutionPath from the application domain's base
                    // directory, whereas the demo download uses Application.StartupPath.
                    envioSolicitudUsuario.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                    DataTable config = new DataTable();


                    Thread.Sleep(100);
                    config = envioSolicitudUsuario.LoadFileConfig();

                    // An empty or missing configuration table stops the demo extraction with
                    // ExtraccionFallida, even though the extraction below reads only the local
                    // zip.
                    if (config == null || config.Rows.Count <= 0) throw new Exception("No se encontro la ruta de descarga");

                    DataRow[] row = config.Select(string.Format("FechaInicial<='{0}' AND FechaFinal >= '{1}'",
                                                                    solicitudInfoSAT.FechaInicial, solicitudInfoSAT.FechaFinal));

                    int endpath = GralConfigInfo.DownloadZipPath.IndexOf(@":\");
                    if (endpath < 0)
                        Ruta_Final = Path.Combine(Application.StartupPath,
                                       GralConfigInfo.DownloadZipPath,
                                       string.Format(@"Metadatos\Importacion xml\FacturasEmitidas\XML\{0}", solicitudInfoSAT.IdSolicitud));
                    else
                        Ruta_Final = Path.Combine(GralConfigInfo.DownloadZipPath,
                                       string.Format(@"Metadatos\Importacion xml\FacturasEmitidas\XML\{0}", solicitudInfoSAT.IdSolicitud));

                    // The zip is read from the same folder and file name that the demo download in
                    // ExecuteValidarAvance writes.
                    envioSolicitudUsuario.ExtractFiles(Path.Combine(Ruta_Final, solicitudInfoSAT.IdSolicitud + ".zip"), solicitudInfoSAT.IdSolicitud + ".zip");

                    statusN = valEstatus.Extraido;
                    mensaje = "Extrayendo paquetes";
                }
                solicitudInfoSAT.CodEstatus = "5000";

                Log(string.Format("FINALIZA EXTRACCION  : {0} | {1}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud));
            }
            catch (Exception ex)
            {
                mensaje = ex.Message;
                // This code reaches the control row written below. If the route then calls
                // ExecuteDeterminarFallaExtraccion, it reads 1003 as the last code; since that is
                // not 1001 or 1002, it routes to PaqueteIcompleto.
                solicitudInfoSAT.CodEstatus = "1003";
                statusN = valEstatus.ExtraccionFallida;
                Log(string.Format("FALLA EXTRACCION  : {0} | {1} | {2}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud, ex.Message));
            }
            finally
            {
                CLS_controlsolicitudInfo controlsolicitudInfo = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.ValidarAvanceExtraccion,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudInfo);
            }
        }
        
        /// <summary>
        /// Decides what follows a failed extraction. While at most two attempts are recorded for
        /// Extrayendo, the last control row's code chooses the outcome: 1001 or 1002 lead to
        /// ExtraccionDetenidaPorEntorno, and any other code to PaqueteIcompleto. After that the
        /// request goes to PorDividir. A failed lookup, such as a null last row, gives
        /// DetenidoPorSAT. The request's Mensaje is not updated here.
        /// </summary>
        public void ExecuteDeterminarFallaExtraccion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                // Example: a count of 3 is more than 2, so the request is split and its last code
                // is not read.
                if (controlsolicitudBAL.GetCantidadDeIntentos(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, valEstatus.Extrayendo) <= 2)
                {
                    CLS_controlsolicitudInfo lastcontrol = controlsolicitudBAL.GetLastControlSolicitudInfo(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud);

                    switch (lastcontrol.codigo)
                    {
                        case "1001":
                        case "1002":
                            statusN = valEstatus.ExtraccionDetenidaPorEntorno;
                            mensaje = "Detenido por Falta de Espacio o Conexion de Red";
                            break;
                        default:
                            statusN = valEstatus.PaqueteIcompleto;
                            mensaje = "Paquete incompleto";
                            break;
                    }  
                }
                else
                {
                    statusN = valEstatus.PorDividir;
                    mensaje = "Diviendo solicitud";
                }
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.DetenidoPorSAT;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.DeterminarFallaExtraccion,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Sends the request back to PorExtraer so the extraction steps run again. The message text
        /// speaks of a download although the status is for extraction.
        /// </summary>
        public void ExecuteReintentarExtraccion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.PorExtraer;
                mensaje = "Reintentando descarga";
            }
            catch(Exception ex)
            {
                statusN = valEstatus.Detenido;
                mensaje = ex.Message;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.ReintentarExtraccion,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Moves an extracted request to PorImportar, which leads the route to the import steps.
        /// </summary>
        public void ExecuteMarcarExtraido(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.PorImportar;
                mensaje = "Paquete extraido";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.ExtraccionFallida;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.MarcarExtraido,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Only marks the request Importando. The import itself runs in ExecuteValidarImportancion.
        /// </summary>
        public void ExecuteImportar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.Importando;
                mensaje = "Por importar paquetes en AuditaNET";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.ImportacionFallida;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Importar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Imports the extracted files through ImportacionStartProcess, which returns the new
        /// status in both modes. The field ImportacionCFDIBAL is used here, so it carries whatever
        /// connection the constructor gave it. Success sets CodEstatus to 5000; a failure sets
        /// ImportacionFallida and leaves the code as it was. Start, end and failure lines are
        /// logged as feedback.
        /// </summary>
        public void ExecuteValidarImportancion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                Log(string.Format("INICIA IMPORTACION   : {0} | {1}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud));
                string Ruta_Final = string.Empty;
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                if (!GralConfigInfo.EsDemo)
                {
                    // Outside demo mode the folder is DownloadZipPath joined with IdSolicitud and
                    // passed through FixPath. It does not use the Metadatos subfolder that the
                    // demo branch uses.
                    Ruta_Final = ImportacionCFDIBAL.FixPath(Path.Combine(GralConfigInfo.DownloadZipPath, solicitudInfoSAT.IdSolicitud));
                    statusN = ImportacionCFDIBAL.ImportacionStartProcess(solicitudInfoSAT, Ruta_Final);
                    mensaje = "Importando paquetes en AuditaNET";
                }
                else
                {
                    // Same drive check as in the download: a path containing ":\" is used as it
                    // is, and any other path is joined under the startup folder.
                    if (GralConfigInfo.DownloadZipPath.IndexOf(@":\") < 0)
                        Ruta_Final = Path.Combine(Application.StartupPath,
                                       GralConfigInfo.DownloadZipPath,
                                       string.Format(@"Metadatos\Importacion xml\FacturasEmitidas\XML\{0}", solicitudInfoSAT.IdSolicitud));
                    else
                        Ruta_Final = Path.Combine(GralConfigInfo.DownloadZipPath,
                                       string.Format(@"Metadatos\Importacion xml\FacturasEmitidas\XML\{0}", solicitudInfoSAT.IdSolicitud));

                    Thread.Sleep(100);
                    statusN = ImportacionCFDIBAL.ImportacionStartProcess(solicitudInfoSAT, Ruta_Final);
                    mensaje = "Importando paquetes en AuditaNET";
                }
                solicitudInfoSAT.CodEstatus = "5000";

                Log(string.Format("FINALIZA IMPORTACION : {0} | {1}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud));
            }
            catch (Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.ImportacionFallida;
                Log(string.Format("FALLA IMPORTACION : {0} | {1} | {2}", solicitudInfoSAT.Id, solicitudInfoSAT.IdSolicitud, ex.Message));
            }
            finally
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.ValidarImportacion,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 1,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Decides what follows a failed import. While at most two attempts are recorded for
        /// Importando, the last control row's code decides: 1001 or 1002 lead to
        /// ImportacionDetenidaPorEntorno with the code left as it was, and any other code leads to
        /// PaqueteIcompleto with code 1005. After that the request goes to PorDividir with code
        /// 1006. Any exception gives Detenido, and the message is prefixed with "Detenido por".
        /// </summary>
        public void ExecuteDeterminarFallaImportacion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);

                // Example: on the first recorded failure the count is 1, which is at most 2, so
                // the last code is checked; a count of 3 goes straight to the split.
                if (controlsolicitudBAL.GetCantidadDeIntentos(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud, valEstatus.Importando) <= 2)
                {
                    CLS_controlsolicitudInfo lastcontrol = new CLS_controlsolicitudInfo();
                    lastcontrol = controlsolicitudBAL.GetLastControlSolicitudInfo(solicitudInfoSAT.IdSolicitudUsuario, solicitudInfoSAT.IdSolicitud);

                    switch (lastcontrol.codigo)
                    {
                        case "1001":
                        case "1002":
                            statusN = valEstatus.ImportacionDetenidaPorEntorno;
                            mensaje = "Detenido por Falta de Espacio o Conexion de Red";
                            break;
                        default:
                            statusN = valEstatus.PaqueteIcompleto;
                            solicitudInfoSAT.CodEstatus = "1005";
                            mensaje = "Paquete Incompleto";
                            break;
                    }
                }
                else
                {
                    statusN = valEstatus.PorDividir;
                    solicitudInfoSAT.CodEstatus = "1006";
                    mensaje = "Solicitud Nueva";
                }
            }
            catch(Exception ex)
            {
                statusN = valEstatus.Detenido;
                mensaje = "Detenido por " + ex.Message;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.DeterminarFallaImportacion,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Sends the request back to PorImportar so the import steps run again.
        /// </summary>
        public void ExecuteReintentarImportacion(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.PorImportar;
                mensaje = "Reintentando importacion";
            }
            catch(Exception ex)
            {
                statusN = valEstatus.Detenido;
                mensaje = ex.Message;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.ReintentarImportacion,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }

        /// <summary>
        /// Moves an imported request to aFinalizar. ExecuteTerminar checks for that status to
        /// choose its success message. The control row is recorded under the Importar action.
        /// </summary>
        public void ExecuteMarcarImportado(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.aFinalizar;
                mensaje = "Paquetes importados";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.ImportacionFallida;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Importar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;
                solicitudBAL.Save(solicitudInfoSAT);
                controlsolicitudBAL.Save(controlsolicitudSAT);
            }
        }
        
        /// <summary>
        /// Closes a request as Finalizado, with a success message only when it arrives in
        /// aFinalizar and an error message otherwise. The control row is saved before the request.
        /// Only when GetSolicitudesNoFinalizadas then returns 0 for the user request are its
        /// control rows removed through EliminarRegistro and the user request saved as Completado.
        /// Otherwise the Completado value set on the loaded object is not stored.
        /// </summary>
        public void ExecuteTerminar(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                statusA = ConvertToEstatusAuditaNet(solicitudInfoSAT.EstatusAuditaNET);
                statusN = valEstatus.Finalizado;

                if (solicitudInfoSAT.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.aFinalizar)
                {
                    mensaje = "Solicitud finalizada por un error"; 
                }
                else
                {
                    mensaje = "Solicitud finalizada correctamente"; 
                }
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
                statusN = valEstatus.Finalizado;
            }
            finally 
            {
                // Loaded before the saves and marked Completado in memory. It is written only
                // inside the condition below, which runs after this request has been saved as
                // Finalizado.
                CLS_SolicitudUsuario_Info solicitudUsuario = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);

                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo
                {
                    idsolicitud = solicitudInfoSAT.IdSolicitud,
                    idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    accion = CLS_AccionInfo.Acciones.Terminar,
                    estatusA = statusA,
                    estatusN = statusN,
                    resultado = solicitudInfoSAT.CodEstatus,
                    Fecha = Convert.ToDateTime(DateTime.Now.ToString("s")),
                    intentos = 0,
                    encola = 0,
                    codigo = solicitudInfoSAT.CodEstatus,
                    mensaje = mensaje
                };

                solicitudInfoSAT.EstatusAuditaNET = ConvertToEstatusSolicitudInfoSAT(statusN);
                solicitudInfoSAT.Mensaje = mensaje;

                solicitudUsuario.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                controlsolicitudBAL.Save(controlsolicitudSAT);
                solicitudBAL.Save(solicitudInfoSAT);

                // Because the request was saved first, the count already reflects it. With two
                // children from a split, the first child to finish still leaves one unfinished,
                // and the second one triggers the cleanup.
                if (solicitudBAL.GetSolicitudesNoFinalizadas(solicitudInfoSAT.IdSolicitudUsuario) == 0)
                {
                    controlsolicitudBAL.EliminarRegistro(solicitudInfoSAT.IdSolicitudUsuario);
                    solicitudUsuarioBAL.Save(solicitudUsuario);
                }
                
            }
        }

        /// <summary>
        /// Marks the user request Detenido and this request Finalizado, then saves both. If the
        /// lookup throws, the empty instance created here is the one saved in finally, and mensaje
        /// holds the exception text.
        /// </summary>
        public void ExecuteMarcarDetenido(CLS_SolicitudInfo solicitudInfoSAT)
        {
            CLS_SolicitudUsuario_Info solicitudUsuario = new CLS_SolicitudUsuario_Info();

            try
            {
                solicitudUsuario = solicitudUsuarioBAL.getSolicitudUsuarioInfobyId(solicitudInfoSAT.IdSolicitudUsuario);
                solicitudUsuario.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                solicitudInfoSAT.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Finalizado;
                mensaje = "No se completo la solicitud";
            }
            catch(Exception ex)
            {
                mensaje = ex.Message;
            }
            finally 
            {
                CLS_controlsolicitudInfo controlsolicitudSAT = new CLS_controlsolicitudInfo();

                controlsolicitudSAT.idsolicitud = solicitudInfoSAT.IdSolicitud;
                controlsolicitudSAT.idSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario;
                controlsolicitudSAT.accion = CLS_AccionInfo.Acciones.Terminar;
                controlsolicitudSAT.estatusA = statusA;
                controlsolicitudSAT.estatusN = statusN;
                controlsolicitudSAT.resultado = solicitudInfoSAT.CodEstatus;
                controlsolicitudSAT.Fecha = Convert.ToDateTime(DateTime.Now.ToString("s"));
                controlsolicitudSAT.intentos = 0;
                controlsolicitudSAT.encola = 0;
                controlsolicitudSAT.codigo = solicitudInfoSAT.CodEstatus;
                controlsolicitudSAT.mensaje = mensaje;

                solicitudUsuarioBAL.Save(solicitudUsuario);
                solicitudBAL.Save(solicitudInfoSAT);
            }
        }

        /// <summary>
        /// Maps a valEstatus to the request's status enum, member by member with the same name. Any
        /// value not listed makes the default throw, and the catch turns that into Desconocido, so
        /// this method never throws. Example: Recuperacion is accepted by ConvertToEstatusAuditaNet
        /// but is not listed here, so mapping it back gives Desconocido.
        /// </summary>
        public CLS_SolicitudInfo.Estatus ConvertToEstatusSolicitudInfoSAT(valEstatus estatusAuditaNet)
        {
            try
            {
                switch (estatusAuditaNet)
                {
                    case valEstatus.Nueva:                          { return CLS_SolicitudInfo.Estatus.Nueva; }
                    case valEstatus.Aceptada:                       { return CLS_SolicitudInfo.Estatus.Aceptada; }
                    case valEstatus.EnProceso:                      { return CLS_SolicitudInfo.Estatus.EnProceso; }
                    case valEstatus.Terminada:                      { return CLS_SolicitudInfo.Estatus.Terminada; }
                    case valEstatus.Error:                          { return CLS_SolicitudInfo.Estatus.Error; }
                    case valEstatus.Rechazada:                      { return CLS_SolicitudInfo.Estatus.Rechazada; }
                    case valEstatus.Vencida:                        { return CLS_SolicitudInfo.Estatus.Vencida; }
                    case valEstatus.Descargando:                    { return CLS_SolicitudInfo.Estatus.Descargando; }
                    case valEstatus.Extrayendo:                     { return CLS_SolicitudInfo.Estatus.Extrayendo; }
                    case valEstatus.Importando:                     { return CLS_SolicitudInfo.Estatus.Importando; }
                    case valEstatus.EsperaDescarga:                 { return CLS_SolicitudInfo.Estatus.EsperaDescarga; }
                    case valEstatus.Importada:                      { return CLS_SolicitudInfo.Estatus.Importada; }
                    case valEstatus.DescargaFallida:                { return CLS_SolicitudInfo.Estatus.DescargaFallida; }
                    case valEstatus.ExtraccionFallida:              { return CLS_SolicitudInfo.Estatus.ExtraccionFallida; }
                    case valEstatus.ImportacionFallida:             { return CLS_SolicitudInfo.Estatus.ImportacionFallida; }
                    case valEstatus.Descargada:                     { return CLS_SolicitudInfo.Estatus.Descargada; }
                    case valEstatus.NoRespondida:                   { return CLS_SolicitudInfo.Estatus.NoRespondida; }
                    case valEstatus.Detenido:                       { return CLS_SolicitudInfo.Estatus.Detenido; }
                    case valEstatus.NoLogrado:                      { return CLS_SolicitudInfo.Estatus.NoLogrado; }
                    case valEstatus.PorDividir:                     { return CLS_SolicitudInfo.Estatus.PorDividir; }
                    case valEstatus.Desconocido:                    { return CLS_SolicitudInfo.Estatus.Desconocido; }
                    case valEstatus.EnColaDescarga:                 { return CLS_SolicitudInfo.Estatus.EnColaDescarga; }
                    case valEstatus.PorDescargar:                   { return CLS_SolicitudInfo.Estatus.PorDescargar; }
                    case valEstatus.Extraido:                       { return CLS_SolicitudInfo.Estatus.Extraido; }
                    case valEstatus.Finalizado:                     { return CLS_SolicitudInfo.Estatus.Finalizado; }
                    case valEstatus.PorExtraer:                     { return CLS_SolicitudInfo.Estatus.PorExtraer; }
                    case valEstatus.PorImportar:                    { return CLS_SolicitudInfo.Estatus.PorImportar; }
                    case valEstatus.DetenidoPorEntorno:             { return CLS_SolicitudInfo.Estatus.DetenidoPorEntorno; }
                    case valEstatus.DetenidoPorSAT:                 { return CLS_SolicitudInfo.Estatus.DetenidoPorSAT; }
                    case valEstatus.ExtraccionDetenidaPorEntorno:   { return CLS_SolicitudInfo.Estatus.ExtraccionDetenidaPorEntorno; }
                    case valEstatus.ImportacionDetenidaPorEntorno:  { return CLS_SolicitudInfo.Estatus.ImportacionDetenidaPorEntorno; }
                    case valEstatus.PaqueteIcompleto:               { return CLS_SolicitudInfo.Estatus.PaqueteIcompleto; }
                    case valEstatus.aFinalizar:                     { return CLS_SolicitudInfo.Estatus.aFinalizar; }
                    default: throw new Exception("El estatus no es valido.");
                }
            }
            catch
            {
                return CLS_SolicitudInfo.Estatus.Desconocido;
            }
        }

        /// <summary>
        /// Reverse of the mapping above. It also maps Recuperacion, and it turns any unlisted
        /// status into Desconocido through the same throw and catch. Every step passes this result
        /// to getNextStep or stores it as statusA, so an unknown status is routed as Desconocido.
        /// </summary>
        public CLS_EstatusInfo.valEstatus ConvertToEstatusAuditaNet(CLS_SolicitudInfo.Estatus estatus)
        {
            try
            {
                switch (estatus)
                {
                    case CLS_SolicitudInfo.Estatus.Nueva:                           { return valEstatus.Nueva; }
                    case CLS_SolicitudInfo.Estatus.Aceptada:                        { return valEstatus.Aceptada; }
                    case CLS_SolicitudInfo.Estatus.EnProceso:                       { return valEstatus.EnProceso; }
                    case CLS_SolicitudInfo.Estatus.Terminada:                       { return valEstatus.Terminada; }
                    case CLS_SolicitudInfo.Estatus.Error:                           { return valEstatus.Error; }
                    case CLS_SolicitudInfo.Estatus.Rechazada:                       { return valEstatus.Rechazada; }
                    case CLS_SolicitudInfo.Estatus.Vencida:                         { return valEstatus.Vencida; }
                    case CLS_SolicitudInfo.Estatus.Descargando:                     { return valEstatus.Descargando; }
                    case CLS_SolicitudInfo.Estatus.Extrayendo:                      { return valEstatus.Extrayendo; }
                    case CLS_SolicitudInfo.Estatus.Importando:                      { return valEstatus.Importando; }
                    case CLS_SolicitudInfo.Estatus.EsperaDescarga:                  { return valEstatus.EsperaDescarga; }
                    case CLS_SolicitudInfo.Estatus.Importada:                       { return valEstatus.Importada; }
                    case CLS_SolicitudInfo.Estatus.DescargaFallida:                 { return valEstatus.DescargaFallida; }
                    case CLS_SolicitudInfo.Estatus.ExtraccionFallida:               { return valEstatus.ExtraccionFallida; }
                    case CLS_SolicitudInfo.Estatus.ImportacionFallida:              { return valEstatus.ImportacionFallida; }
                    case CLS_SolicitudInfo.Estatus.Recuperacion:                    { return valEstatus.Recuperacion; }
                    case CLS_SolicitudInfo.Estatus.Descargada:                      { return valEstatus.Descargada; }
                    case CLS_SolicitudInfo.Estatus.NoRespondida:                    { return valEstatus.NoRespondida; }
                    case CLS_SolicitudInfo.Estatus.Finalizado:                      { return valEstatus.Finalizado; }
                    case CLS_SolicitudInfo.Estatus.PorExtraer:                      { return valEstatus.PorExtraer; }
                    case CLS_SolicitudInfo.Estatus.PorImportar:                     { return valEstatus.PorImportar; }
                    case CLS_SolicitudInfo.Estatus.DetenidoPorEntorno:              { return valEstatus.DetenidoPorEntorno; }
                    case CLS_SolicitudInfo.Estatus.DetenidoPorSAT:                  { return valEstatus.DetenidoPorSAT; }
                    case CLS_SolicitudInfo.Estatus.Detenido:                        { return valEstatus.Detenido; }
                    case CLS_SolicitudInfo.Estatus.NoLogrado:                       { return valEstatus.NoLogrado; }
                    case CLS_SolicitudInfo.Estatus.PorDividir:                      { return valEstatus.PorDividir; }
                    case CLS_SolicitudInfo.Estatus.Desconocido:                     { return valEstatus.Desconocido; }
                    case CLS_SolicitudInfo.Estatus.EnColaDescarga:                  { return valEstatus.EnColaDescarga; }
                    case CLS_SolicitudInfo.Estatus.PorDescargar:                    { return valEstatus.PorDescargar; }
                    case CLS_SolicitudInfo.Estatus.Extraido:                        { return valEstatus.Extraido; }
                    case CLS_SolicitudInfo.Estatus.ExtraccionDetenidaPorEntorno:    { return valEstatus.ExtraccionDetenidaPorEntorno; }
                    case CLS_SolicitudInfo.Estatus.ImportacionDetenidaPorEntorno:   { return valEstatus.ImportacionDetenidaPorEntorno; }
                    case CLS_SolicitudInfo.Estatus.PaqueteIcompleto:                { return valEstatus.PaqueteIcompleto; }
                    case CLS_SolicitudInfo.Estatus.aFinalizar:                      { return valEstatus.aFinalizar; }
                    default: throw new Exception("El estatus no es valido.");
                }
            }
            catch
            {
                return valEstatus.Desconocido;
            }
        }

        /// <summary>
        /// Builds a child request from a source request. It copies the user request id, the three
        /// RFCs, the import flags and the source's own Padre value. The range comes from the two
        /// DateEdit properties. FechaSolicitud is set to now, so the hrsVida clock starts again for
        /// the child. The status starts as Nueva and the type as CFDI, and no IdSolicitud is set.
        /// Any failure is rethrown with the method name prefixed to the message.
        /// </summary>
        private CLS_SolicitudInfo BuildSolicitudSAT(CLS_SolicitudInfo solicitudInfoSAT)
        {
            try
            {
                return new CLS_SolicitudInfo()
                {
                    IdSolicitudUsuario = solicitudInfoSAT.IdSolicitudUsuario,
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = FechaInicialDateEdit,
                    FechaFinal = FechaFinalDateEdit,
                    RFCSolicitante = solicitudInfoSAT.RFCSolicitante,
                    RFCEmisor = solicitudInfoSAT.RFCEmisor,
                    RFCReceptor = solicitudInfoSAT.RFCReceptor,
                    EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Nueva,
                    TipoSolicitud = "CFDI",
                    ImportClients = solicitudInfoSAT.ImportClients,
                    ImportEmployesProduct = solicitudInfoSAT.ImportEmployesProduct,
                    ImportEmployes = solicitudInfoSAT.ImportEmployes,
                    ImportProducts = solicitudInfoSAT.ImportProducts,
                    ImportSuplierProduct = solicitudInfoSAT.ImportSuplierProduct,
                    ImportSuppliers = solicitudInfoSAT.ImportSuppliers,
                    Padre = solicitudInfoSAT.Padre
                };
            }
            catch(Exception ex)
            {
                throw new Exception("BuildSolicitudSAT: " + ex.Message);
            }
        }

        /// <summary>
        /// Logs with IsFeedBack true, so the message also becomes the ServerZero progress text.
        /// </summary>
        private void Log(string msg)
        {
            Log(msg, true);
        }

        /// <summary>
        /// Appends one line to a daily file, LOG_ANDG_ followed by the yyyy-MM-dd date, inside an
        /// AuditaNetTMP folder under ExecutionPath; the folder is created when missing. Each line
        /// is a timestamp in the pattern yyyy-MM-ddTHH:mm:ss fff, then " - " and the message. The
        /// feedback text is updated before any file access, so it changes even when writing fails.
        /// Failures are written to the console and not rethrown.
        /// </summary>
        private void Log(string msg, bool IsFeedBack)
        {
            try
            {
                if (IsFeedBack) _ServerZeroFeedBack = msg.Trim();
                string TempPath = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(TempPath)) Directory.CreateDirectory(TempPath);

                string sPathName = Path.Combine(TempPath, string.Format("LOG_ANDG_{0}.txt", DateTime.Now.ToString("yyyy-MM-dd")));
                string sContent = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd'T'HH:mm:ss fff"), msg, Environment.NewLine);

                File.AppendAllText(sPathName, sContent);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        /// <summary>
        /// Sends the request's data as an XML call named Solicitud and returns the Value from the
        /// reply's Response, Answer, Result path as an int. StatusSAT is always sent as Aceptada
        /// and Id as 0. A non-empty Comments value is thrown and, like any other failure including
        /// a non-numeric Value, ends in -1. A missing Value gives 0 rather than -1, because
        /// Convert.ToInt32 of a null string returns 0.
        /// </summary>
        private int SaveRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> data = new Dictionary<string, string>();
                // The H specifier does not pad the hour, so 9:05 in the morning is sent as 9:05:00
                // rather than 09:05:00.
                data.Add("InitialDate", SATWSSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd H:mm:ss"));
                data.Add("FinalDate", SATWSSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd H:mm:ss"));
                data.Add("RFCRequest", SATWSSolicitudInfo.RFCSolicitante);
                data.Add("RFCSender", SATWSSolicitudInfo.RFCEmisor);
                data.Add("RFCReceiver", SATWSSolicitudInfo.RFCReceptor);
                data.Add("RequestType", SATWSSolicitudInfo.TipoSolicitud);
                data.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                data.Add("StatusSAT", "Aceptada");
                data.Add("Id", "0");

                CLS_RequestService requestService = new CLS_RequestService();

                var resultXml   = requestService.CreateXML_Call("Solicitud", data);
                var response    = requestService.SaveRequestSAT(resultXml);

                var Id          = requestService.GetValueAttrib(response, new string[] { "Response", "Answer", "Result", "Value" });
                var Message     = requestService.GetValueAttrib(response, new string[] { "Response", "Answer", "Result", "Message" });
                var Exeption    = requestService.GetValueAttrib(response, new string[] { "Response", "Answer", "Result", "Comments" });

                if (!string.IsNullOrEmpty(Exeption))
                    throw new Exception(Exeption);

                return Convert.ToInt32(Id);
            }
            catch (Exception)
            {
                return -1;
            }
        }
    }
}
