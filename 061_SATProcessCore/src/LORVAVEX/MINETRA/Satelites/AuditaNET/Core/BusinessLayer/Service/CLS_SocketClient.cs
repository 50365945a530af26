/*
 * Keeps a monitoring connection to a ServerZero host and answers its requests about this service.
 * The constructor builds the client's identity and subscribes to its connection and request
 * events. Connect sends the current Alias and opens the link, and Disconnect closes it. Connection
 * events keep IsConnected and the log in step. GET requests get a fixed "running" reply, and SEND
 * requests described as EXECUTE_TASK are handed to a new thread.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.Global;
using SATProcessCore.Properties;
using System;
using System.Diagnostics;
using System.Threading;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_SocketClient
    {
        /// <summary>
        /// Created once in the constructor and reused by every Connect and Disconnect, so event
        /// subscriptions are made only once.
        /// </summary>
        private CLS_ServerZeroClient client = null;

        public bool IsConnected { get; private set; }
        public int Port { get; set; }
        public string HostName { get; set; } = string.Empty;

        public string Alias { get; set; }

        public CLS_SocketServer Server { get; set; }

        /// <summary>
        /// Constructor predeterminado.
        /// </summary>
        public CLS_SocketClient()
        {
            // Alias is still null here, because callers can only set the property after the
            // constructor returns; Connect copies the real value later.
            CLS_ServerZeroClient.Client_Info info = new CLS_ServerZeroClient.Client_Info() {
                Id = "73263e90-9c9d-43d3-a2f1-cda33ab3e6e6",
                Module = Resources.AssemblyName,
                Name = "ServerZeroService",
                Description = Resources.AssemblyDescription,
                Alias = Alias
            };
            client = new CLS_ServerZeroClient(info);
            client.OnServerZeroConnection += Client_OnServerZeroConnection;
            client.OnResquest += Client_OnResquest;
        }

        /// <summary>
        /// Establece la conexión TCP con el Host de equipos Zero.
        /// </summary>
        /// <remarks>
        /// Creación: 27/Octubre/2017
        /// </remarks>
        public void Connect()
        {
            // Refreshes the alias right before connecting, so it must be assigned before Connect
            // is called.
            client.ClientInfo.Alias = Alias;
            // HostName defaults to an empty string, so HostName and Port must be set before this
            // call.
            client.Connect(HostName, Port, 1000);
        }

        /// <summary>
        /// Cierra la conexión con el Host de equipos Zero.
        /// </summary>
        public void Disconnect()
        {
            client.Disconnect();
            // Cleared here directly instead of waiting for a disconnection event.
            IsConnected = false;
        }

        #region Socket
        private void Client_OnServerZeroConnection(CLS_ServerZeroClient.ConnectionStatus e)
        {
            // Tracks the state reported by the client.
            IsConnected = e.IsConnected;
            if(e.IsConnected)
            { Funciones.Log("Conectado para monitoreo.", EventLogEntryType.Information, 0); }
            else
            { Funciones.Log("Desconectado de monitoreo.", EventLogEntryType.Warning, 0); }
        }
        
        /// <summary>
        /// Evento manejador que se desencadena al recibir una solicitud de Monitoreo.
        /// </summary>
        private void Client_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            // Exceptions are logged and swallowed, so the client's event source never sees them.
            try
            {
                switch (e.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.GET:
                        {
                            //Solicitud para obtener el estado del servicio.

                            SendStatus(e);
                        }
                        break;
                    // SEND requests with any other description are ignored.
                    case CLS_ServerZeroClient.eRequestType.SEND:
                        {
                            //Solicitud para ejecutar tareas de servicio.

                            if (e.Description == "EXECUTE_TASK")
                            {
                                // A separate thread lets this handler return at once; exceptions
                                // inside the thread are outside this try block.
                                Thread thread = new Thread(() =>
                                {
                                    ExecuteTask(e);
                                });
                                thread.Start();
                            }
                        }
                        break;
                }
            }
            catch(Exception ex)
            {
                Funciones.Log(string.Format("Monitoreo_OnRequest: {0}", ex.Message), EventLogEntryType.Information, 0);
            }
        }

        /// <summary>
        /// Retorna la información de estado de la aplicación.
        /// </summary>
        /// <param name="request"></param>
        /// <remarks>
        /// Creación: 28/Octubre/2017
        /// </remarks>
        private void SendStatus(CLS_ServerZeroClient.Request request)
        {
            // Reuses the request's Id so the server's ClientResponse can match this reply to the
            // pending request by RequestId.
            CLS_ServerZeroClient.Response response = new CLS_ServerZeroClient.Response(request.Id);
            response.OK = true;
            response.Description = "El servicio de ServerZero se encuentra en ejecución";
            client.SendResponse(response);
        }

        private void ExecuteTask(CLS_ServerZeroClient.Request request)
        {
        }

        #endregion
    }
}
