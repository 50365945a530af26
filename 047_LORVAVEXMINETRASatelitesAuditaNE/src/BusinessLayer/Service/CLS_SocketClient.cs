/*
 * Wraps a CLS_ServerZeroClient so this process can register for monitoring and answer its
 * requests. The constructor builds the client identity and hooks the connection and request
 * events. Connect then pushes the current Alias and opens the link to HostName and Port.
 * Connection changes update IsConnected and write to the log. Incoming requests are dispatched by
 * type: status requests get an immediate OK response, and "EXECUTE_TASK" orders are handed to
 * their own thread.
 */
using System;
using System.Diagnostics;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using LORVAVEX.EVRERA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_SocketClient
    {
        #region Atributos y Propiedades

        private CLS_ServerZeroClient client;
        
        public string HostName { get; set; } = string.Empty;

        public int Port { get; set; }

        public string Alias { get; set; }

        public bool IsConnected { get; private set; }

        public CLS_SocketServer Server { get; set; }

        #endregion

        #region Constructor
        public CLS_SocketClient()
        {
            // Alias is read here before any object initializer on this instance has run, so at
            // this point it still holds null; Connect copies the real value in later.
            CLS_ServerZeroClient.Client_Info ClientInfo = new CLS_ServerZeroClient.Client_Info
            {
                Id = "73263e90-9c9d-43d3-a2f1-cda33ab3e6e6",
                Module = Resources.AssemblyName,
                Name = "ServerZeroService",
                Description = Resources.AssemblyDescription,
                Alias = this.Alias
            };

            client = new CLS_ServerZeroClient(ClientInfo);

            // Handlers are attached once per instance here rather than in Connect, so connecting
            // again after Disconnect reuses these subscriptions instead of stacking duplicates.
            client.OnServerZeroConnection += new CLS_ServerZeroClient.ServerConnectionHandler(Client_OnServerZeroConnection);
            client.OnResquest += new CLS_ServerZeroClient.ServerZeroRequestHandler(Client_OnResquest);
        }
        #endregion
        

        #region Métodos
        public void Connect()
        {
            // Needed because Alias is usually set after construction; without this the server
            // would receive the null alias captured in the constructor.
            client.ClientInfo.Alias = this.Alias;
            client.Connect(this.HostName, this.Port, 1000);
        }

        public void Disconnect()
        {
            client.Disconnect();
            // Cleared here as well as by the connection event, so the flag reads false as soon as
            // Disconnect returns even if no status event is raised.
            IsConnected = false;
        }
        #endregion

        #region Eventos

        /// <summary>
        /// Método de evento que se ejecuta cuando el cliente cambia de conexión.
        /// </summary>
        /// <param name="e">Parámetro que demuestra el estatus de la conexión</param>
        private void Client_OnServerZeroConnection(CLS_ServerZeroClient.ConnectionStatus e)
        {
            // The flag simply mirrors whatever status the client last reported, so it can change
            // without any call to Connect or Disconnect.
            IsConnected = e.IsConnected;

            //Si se está conectando
            if (e.IsConnected)
            {
                Funciones.Log("Conectado para monitoreo.", EventLogEntryType.Information, 0);

            }
            else
            {
                Funciones.Log("Desconectado de monitoreo.", EventLogEntryType.Warning, 0);

            }
        }

        /// <summary>
        /// Método de evento que se ejecuta cuando el cliente recibe una solicitud del monitor.
        /// </summary>
        /// <param name="sender">ServerZeroClient <= sender.SendResponse(Response);</param>
        /// <param name="e">Datos de la solicitud <= sender.SendResponse(Response);</param>
        private void Client_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                switch (e.ResquestType)
                {
                    //Status Request
                    case CLS_ServerZeroClient.eRequestType.StatusRequest:
                        {

                            SendStatus(e);

                            break;
                        }
                    //ExecOrder Request
                    case CLS_ServerZeroClient.eRequestType.ExecOrder:
                        {
                            // Orders are told apart by their Description text. Only the exact
                            // string "EXECUTE_TASK" does anything; any other value is ignored.
                            switch (e.Description)
                            {
                                case "EXECUTE_TASK":
                                    {
                                        // A separate thread keeps the request event from blocking
                                        // while the task runs. The surrounding try covers only
                                        // creating and starting the thread, not ExecuteTask
                                        // itself.
                                        System.Threading.Thread T = new System.Threading.Thread(delegate () { ExecuteTask(e); });
                                        T.Start();
                                        break;
                                    }
                                default:
                                    break;
                            }

                            break;
                        }
                    //Status Response
                    case CLS_ServerZeroClient.eRequestType.StatusResponse:
                        {
                            // Status responses, messages, operator messages and exceptions reach
                            // their own cases but are ignored, as is any type not listed.
                            break;
                        }
                    case CLS_ServerZeroClient.eRequestType.Message:
                        {
                            break;
                        }                       
                    case CLS_ServerZeroClient.eRequestType.MessageforOperator:
                        {
                            break;
                        }
                    case CLS_ServerZeroClient.eRequestType.Exception:
                        {
                            break;
                        }

                    default:
                        break;
                }                
            }
            catch (Exception ex)
            {
                Funciones.Log($"Monitoreo_OnRequest: {ex.Message}", EventLogEntryType.Information, 0);
            }
        }

        #endregion
        
        private void SendStatus(CLS_ServerZeroClient.Request request)
        {
            // The response carries the request Id so the requester can pair it with the request it
            // is waiting on.
            var response = new CLS_ServerZeroClient.Response(request.Id)
            {
                OK = true,
                Description = "El servicio de ServerZero se encuentra en ejecución"
            };
            
            // The response goes out through the wrapped client field, not through the handler's
            // sender argument.
            client.SendResponse(response);
        }

        private void ExecuteTask(CLS_ServerZeroClient.Request request)
        {
        }


    }
}
