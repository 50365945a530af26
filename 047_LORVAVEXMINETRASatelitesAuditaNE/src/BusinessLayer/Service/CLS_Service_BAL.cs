using System;
using System.Threading;
using LORVAVEX.EVRERA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Service host that answers monitor status requests over ServerZero and starts and stops the
    /// request monitor.
    /// </summary>
    public class CLS_Service_BAL
    {
        #region Propiedades        
        /// <summary>
        /// Static, so every instance of this class shares these values; set them before Start.
        /// </summary>
        public static string UserLogin { get; set; }

        public static string UserPassword { get; set; }

        public static string ServiceAlias { get; set; }
        #endregion

        #region Propiedades
        /// <summary>
        /// ServerZero connection is skipped unless this is non-blank and ServerZeroPort is above
        /// zero.
        /// </summary>
        public static string ServerZeroHostName { get; set; }

        public static int ServerZeroPort { get; set; }

        private CancellationTokenSource MonitoringTokenSource;

        private CLS_MonitorSolicitudesCFDI_BAL MonitorSolicitudesBal = new CLS_MonitorSolicitudesCFDI_BAL();
        #endregion

        #region Eventos ServerZero

        private CLS_ServerZeroClient SZClient;
        
        /// <summary>
        /// Every request is answered, even unknown types; only StatusRequest gets OK set and a
        /// description, other types get a bare Response carrying the request Id.
        /// </summary>
        private void SZClient_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                CLS_ServerZeroClient.Response Response = new CLS_ServerZeroClient.Response(e.Id);

                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.StatusRequest:
                        {
                            Response.OK = true;
                            Response.Description = "Servicio en ejecución";
                            break;
                        }
                    default:
                        break;
                }

                sender.SendResponse(Response);
            }
            catch (Exception ex)
            {
                // Errors are only written to the console so a failing reply never escapes into the
                // client's event thread.
                Console.WriteLine("SZClient_OnResquest: " + ex.Message);
            }
        }
        #endregion

        #region Métodos

        /// <summary>
        /// The connection must come before StartMonitor so a status request arriving while the
        /// monitor starts can already be answered.
        /// </summary>
        public void Start()
        {
            /*Se realiza primero la conexión de ServerZero para que al momento de llegar un Request al monitor de solicitudes 
             * pueda regresar el status*/
            ServerZeroConnect();



            //Creamos una instancia nueva de CancellationTokenSource
            if (MonitoringTokenSource != null)
            {
                //Limpiamos la instancia de un monitor anterior
                MonitoringTokenSource.Dispose();
            }

            // A fresh token source on each Start, so a Stop then Start cycle never reuses a
            // cancelled token.
            MonitoringTokenSource = new CancellationTokenSource();


            // Mandamos a correr en segundo plano el monitor de solicitudes
            MonitorSolicitudesBal.StartMonitor();
        }

        /// <summary>
        /// Order is the reverse of Start: ServerZero first, then the token, then the monitor.
        /// </summary>
        public void Stop()
        {
            // Mandamos a detener el servicio de ServerZero
            ServerZeroDisconnect();

            if (MonitoringTokenSource != null)
            {
                // Mandamos a cancelar la tarea del monitor de solicitudes
                MonitoringTokenSource.Cancel();

                // Liberamos la tarea de cancelación y asignamos el valor a nulo
                MonitoringTokenSource?.Dispose();
                // Set to null so a second Stop skips the Cancel and Dispose of a disposed source.
                MonitoringTokenSource = null;
            }

            // Mandamos a detener el servicio del monitor de solicitudes
            MonitorSolicitudesBal.StopMonitor();
        }

        private void ServerZeroConnect()
        {
            try
            {
                // With no host or a zero port the service runs without ServerZero and SZClient
                // stays null.
                if (ServerZeroPort > 0 && !string.IsNullOrWhiteSpace(ServerZeroHostName))
                {
                    var ClientInfo = new CLS_ServerZeroClient.Client_Info
                    {
                        Id = "7797260f-a237-42dd-af45-9715005f1a11",
                        Module = "AuditaNet",
                        Name = "AuditaNetService",
                        Alias = ServiceAlias,
                        Description = "Servicio de AuditaNet para el monitoreo de solicitudes.",
                        Monitorable = true
                    };

                    // A new client is built on every connect, so the handler below is attached to
                    // that client only.
                    SZClient = new CLS_ServerZeroClient(ClientInfo);

                    /*Eventos*/
                    SZClient.OnResquest += new CLS_ServerZeroClient.ServerZeroRequestHandler(SZClient_OnResquest);


                    // The third argument is passed as 1000 on both clients in this code.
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
                // SZClient is null when ServerZeroConnect skipped or failed; the catch absorbs
                // that so Stop keeps going.
                SZClient.Disconnect();
            }
            catch (Exception ex)
            {
                Console.WriteLine("ServerZeroDisconnect: " + ex.Message);
            }
        }
        #endregion
    }
}
