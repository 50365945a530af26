/*
 * Starts and stops the service around a monitor of requests. The constructor reads the shared
 * configuration and creates the monitor. Start fills in missing configuration and loads the
 * service user from the corporate database in multi-company mode, or from the local password
 * database otherwise. It then connects as a monitorable client that answers status requests and
 * starts the monitor. The static UserLogin and the ServerZero host and port must be set before
 * Start, because the user lookup and the connection read them. Stop disconnects and stops the
 * monitor.
 */
using Microsoft.Win32.TaskScheduler;
using LORVAVEX.MINETRA.CoreFoundation.Corp.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SystemProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using LORVAVEX.CORP.RPAs.BusinessLayer;
using System;
using System.Threading;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_RequestManager
    {
        /// <summary>
        /// Recreated on each Start, after the previous one is disposed. Stop cancels it, disposes
        /// it and sets it to null.
        /// </summary>
        private CancellationTokenSource _MonitoringTokenSource;

        private CLS_MonitorSolicitudesSat_BAL _Monitor;

        public CLS_SocketServer Socket = GeneralProperties.SocketServer;

        private LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient SZClient;

        public CLS_SocketServer ServerAuditaNet;

        public CLS_ConnectedClient_BAL ConnectedClientBal = CLS_ConnectedClient_BAL.GetInstance();

        /// <summary>
        /// Holds the initials used for the lookup before Start. A successful lookup overwrites it
        /// with the found user's Login.
        /// </summary>
        public static string UserLogin { get; set; }

        public static string UserPassword { get; set; }

        public static string ServiceAlias { get; set; }


        public static string ServerZeroHostName { get; set; }

        /// <summary>
        /// ServerZeroConnect connects only when this value is greater than zero and
        /// ServerZeroHostName is not blank.
        /// </summary>
        public static int ServerZeroPort { get; set; }

        public int AuditaNetPort { get; set; }



        /// <summary>
        /// Configuration is loaded into global state here. Start reloads it only if the object is
        /// missing or DbSystem is empty.
        /// </summary>
        public CLS_RequestManager()
        {
            PROCNASA.GLOBAL.CONFIG = new PROCNASA.BusinessLayer.CLS_Config99("LORVAVEX", AppDomain.CurrentDomain.BaseDirectory);
            PROCNASA.GLOBAL.CONFIG.LoadXMLSchema();
            PROCNASA.GLOBAL.CONFIG.Read();
            _Monitor = new CLS_MonitorSolicitudesSat_BAL();
        }
        /// <summary>
        /// Each reply carries the incoming request's Id. Only GetServiceStatus sets OK and a
        /// description. Any other request type is answered with a Response in its default state.
        /// </summary>
        private void SZClient_OnResquest(PROCNASA.BusinessLayer.CLS_ServerZeroClient sender, PROCNASA.BusinessLayer.CLS_ServerZeroClient.Request e)
        {
            try
            {
                //Inicializar Clase para responder solicitud

                PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response response = new PROCNASA.BusinessLayer.CLS_ServerZeroClient.Response(e.Id);

                switch (e.ResquestType)
                {
                    case PROCNASA.BusinessLayer.CLS_ServerZeroClient.eRequestType.GetServiceStatus:
                        response.OK = true;
                        response.Description = "Servicio en ejecución";
                        break;
                }

                sender.SendResponse(response);
            }
            catch (Exception ex)
            {
                Console.WriteLine("SZClient_OnResquest: " + ex.Message);
            }
        }

        public void Start()
        {
            string CurrentPath = AppDomain.CurrentDomain.BaseDirectory;

            // When configuration is reloaded here, the three connection strings are copied from
            // the values just read and the system key is set.
            if (PROCNASA.GLOBAL.CONFIG == null || string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.DbSystem))
            {
                PROCNASA.GLOBAL.CONFIG = new PROCNASA.BusinessLayer.CLS_Config99("Lorvavex", CurrentPath);
                PROCNASA.GLOBAL.CONFIG.Read();
                PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString;
                PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = PROCNASA.GLOBAL.CONFIG.PassConnectionString;
                PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = "AuditaNET";
            }

            if (Funciones.EsMultiEmpresa())
            {
                string Folder = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\", "");
                // The corporate configuration is read only when it is absent or its server name is
                // blank, so an existing one is kept.
                if (PROCNASA.GLOBAL.CONFIG_CORP == null || string.IsNullOrWhiteSpace(PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraServer))
                {
                    PROCNASA.GLOBAL.CONFIG_CORP = new PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp", CurrentPath);
                    PROCNASA.GLOBAL.CONFIG_CORP.Read();

                    PROCNASA.GLOBAL.CONFIG_CORP.CLAVE_SISTEMA = "AuditaNET";
                }

                LoadUserDbMinetra();
            }
            else
            {
                LoadUser();
            }

            // Connection failures are only written to the console, so Start still goes on to start
            // the monitor.
            ServerZeroConnect();

            if (_MonitoringTokenSource != null)
            {
                _MonitoringTokenSource.Dispose();
            }

            _MonitoringTokenSource = new CancellationTokenSource();

            _Monitor.Start();
        }

        /// <summary>
        /// The client is disconnected first, then the token source is cleared, and then the monitor
        /// is stopped.
        /// </summary>
        public void Stop()
        {
            ServerZeroDisconnect();

            if (_MonitoringTokenSource != null)
            {
                _MonitoringTokenSource.Cancel();
                _MonitoringTokenSource.Dispose();
                _MonitoringTokenSource = null;
            }

            _Monitor.Stop();
        }

        private void ServerZeroConnect()
        {
            try
            {
                // With no port or host, no client is created and the service runs without
                // reporting its status.
                if (ServerZeroPort > 0 && !string.IsNullOrWhiteSpace(ServerZeroHostName))
                {
                    PROCNASA.BusinessLayer.CLS_ServerZeroClient.Client_Info client = new PROCNASA.BusinessLayer.CLS_ServerZeroClient.Client_Info
                    {
                        Id = "7797260f-a237-42dd-af45-9715005f1a11",
                        Module = "AuditaNet",
                        Name = "AuditaNetService",
                        Alias = ServiceAlias,
                        Description = "Servicio de AuditaNet para el monitoreo de solicitudes.",
                        Monitorable = true
                    };

                    SZClient = new PROCNASA.BusinessLayer.CLS_ServerZeroClient(client);
                    SZClient.OnResquest += SZClient_OnResquest;
                    SZClient.Connect(ServerZeroHostName, ServerZeroPort, 1000);
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("ServerZeroConnect: " + ex.Message);
            }
        }
        private void ServerZeroDisconnect()
        {
            try
            {
                // Any exception here is only written to the console, so Stop still goes on to
                // cancel the token and stop the monitor.
                SZClient.Disconnect();
            }
            catch (Exception ex)
            {
                Console.WriteLine("ServerZeroDisconnect: " + ex.Message);
            }
        }

        /// <summary>
        /// Looks up the global user by the configured initials and replaces UserLogin and
        /// UserPassword with the stored values. A missing user is thrown and rethrown with a
        /// "LoadUserDbMinetra: " prefix, which stops Start.
        /// </summary>
        public void LoadUserDbMinetra()
        {
            try
            {
                // The "as" cast yields null when the returned object is not a CLS_USUARIO, and
                // that null case reports the user as not found.
                PROCNASA.GLOBAL.gUsuario = CLS_User_BAL.GetUserByInitials(UserLogin) as PROCNASA.Classes.CLS_USUARIO;

                if (PROCNASA.GLOBAL.gUsuario == null)
                {
                    throw new Exception($"No se encontro el usuario [{UserLogin}]. Verifique su configuración y reinicie el servicio.");
                }
                else
                {
                    UserLogin = PROCNASA.GLOBAL.gUsuario.Login;
                    UserPassword = PROCNASA.GLOBAL.gUsuario.Password;
                }
            }
            catch (Exception e)
            {
                throw new Exception("LoadUserDbMinetra: " + e.Message);
            }
        }

        /// <summary>
        /// Same as LoadUserDbMinetra, but the user is looked up in the local password database.
        /// </summary>
        public void LoadUser()
        {
            try
            {
                // A null result ends in an exception wrapped with "LoadUser: ", so Start fails
                // before connecting or starting the monitor.
                PROCNASA.GLOBAL.gUsuario = PROCNASA.Classes.CLS_USUARIO.GetUsuaurioByInicialesDbPass(UserLogin);

                if (PROCNASA.GLOBAL.gUsuario == null)
                {
                    throw new Exception($"No se encontro el usaurio [{UserLogin}]. Verifique su configuración y reinicie el servicio.");
                }
                else
                {
                    UserLogin = PROCNASA.GLOBAL.gUsuario.Login;
                    UserPassword = PROCNASA.GLOBAL.gUsuario.Password;
                }
            }
            catch (Exception e)
            {

                throw new Exception("LoadUser: " + e.Message);
            }
        }
    }
}
