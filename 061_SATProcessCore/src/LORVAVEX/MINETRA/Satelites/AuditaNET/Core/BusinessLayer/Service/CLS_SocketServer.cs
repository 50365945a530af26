using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.TcpSocket;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Threading;
using System.Threading.Tasks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_SocketServer
    {
        public CLS_ConnectedClient_BAL ConnectedClientBal = CLS_ConnectedClient_BAL.GetInstance();

        private CLS_SolicitudesPendientes_BAL PendingRequests = new CLS_SolicitudesPendientes_BAL();
        private CLS_StoredRequests_BAL StoredRequestsBal = new CLS_StoredRequests_BAL();
        private List<string> AnonymousClients = new List<string>();
        private List<CLS_StoredRequest_Info> StoredExecuteTaskRequests = new List<CLS_StoredRequest_Info>();

        public CLS_Server Server;
        public int Port { get; set; }

        #region Methods
        /// <summary>
        /// Inicia el socket de escucha que monitorea comunicación con los equipos Zero.
        /// </summary>
        /// <remarks>
        /// Creación: 31/Octubre/2017
        /// </remarks>
        public void Start()
        {
            try
            {
                Server = new CLS_Server();
                Server.SocketAccepted += Server_SocketAccepted;
                Server.Start(Port);
            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Detiene el socket de escucha y desconecta a todos los clientes.
        /// </summary>
        public void Stop()
        {
            try
            {
                if (Server != null)
                {
                    Server.SocketAccepted -= Server_SocketAccepted;
                    Server.Stop();
                }
                ConnectedClientBal.DisconnectAllClients();
            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Restart the StartNetSocket process
        /// </summary>
        public void Restart()
        {
            try
            {
                Stop();
                Start();
            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Registra los datos de la aplicación que ha iniciado sesión.
        /// </summary>
        /// <param name="ConnClientInfo"></param>
        /// <param name="Data"></param>
        public void RegisterApplication(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                CLS_ServerZeroClient.Client_Info ClientInfo = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Client_Info)) as CLS_ServerZeroClient.Client_Info;

                Funciones.Log("REGISTRO APPLICACION : " + ClientInfo?.Id + " | " + ClientInfo?.Alias + " - " + ClientInfo?.Name);

                if (ConnClientInfo != null && ClientInfo != null)
                {
                    if (ConnClientInfo != null)
                    {
                        ConnClientInfo.Id = ClientInfo.Id;
                        ConnClientInfo.Module = ClientInfo.Module;
                        ConnClientInfo.Name = ClientInfo.Name;
                        ConnClientInfo.Description = ClientInfo.Description;
                        ConnClientInfo.Alias = ClientInfo.Alias;

                        if (ClientInfo.Id != "6a55630c-3de8-4c50-a809-068feec20faa")
                        {
                            ConnectedClientBal.UpdateBySocketId(ConnClientInfo);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("RegisterApplication: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Procesa las peticiones de los equipos cliente.
        /// </summary>
        /// <param name="ConnClientInfo"></param>
        /// <param name="Data"></param>
        /// <remarks>
        /// Creación: 11/Octubre/2016
        /// </remarks>
        public void ClientRequest(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            CLS_ServerZeroClient.Request ClientRequest;

            CLS_StoredRequest_Info requestInfo = null;

            try
            {
                ClientRequest = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Request)) as CLS_ServerZeroClient.Request;

                //Buscamos las peticiones almacenadas para enlazarlas con la información de la petición en caso que coincidan los id.
                if (ClientRequest != null && this.StoredExecuteTaskRequests != null && StoredExecuteTaskRequests.Count > 0)
                {
                    requestInfo = StoredExecuteTaskRequests.Find(x => !String.IsNullOrWhiteSpace(x.requestId) && x.requestId.Equals(ClientRequest.Id, StringComparison.OrdinalIgnoreCase));

                    if (requestInfo != null)
                    { requestInfo.request = ClientRequest; }
                }

                switch (ClientRequest.ResquestType)
                {
                    case CLS_ServerZeroClient.eRequestType.GET:
                        switch (ClientRequest.Id)
                        {
                            case "GET_CONNECTED_CLIENTS":
                                break;
                        }
                        break;
                    case CLS_ServerZeroClient.eRequestType.SEND:
                        switch (ClientRequest.Id)
                        {
                            case "SEND_MONITORING_STATUS":
                                break;
                            case "SEND_NOT_MONITORING_STATUS":
                                break;
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("ClientRequest: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Actualiza la información del estado de los equipos que se reciben en las respuestas.
        /// </summary>
        /// <param name="ConnClientInfo"></param>
        /// <param name="Data"></param>
        /// <remarks>
        /// Creación: 11/Octubre/2016
        /// </remarks>
        public void ClientResponse(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                CLS_ServerZeroClient.Response ClientResponse = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Response)) as CLS_ServerZeroClient.Response;
                Console.WriteLine();

                CLS_StoredRequest_Info requestInfo = StoredRequestsBal.FindStoredRequestInfo(ClientResponse.RequestId);

                if(requestInfo != null)
                {
                    requestInfo.response = ClientResponse;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("ClientResponse: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Envía una petición al cliente por el Id de la aplicación.
        /// </summary>
        /// <param name="ClientId">Id de la aplicación receptora de la petición.</param>
        /// <param name="ClientAlias">Alias identificador de la petición, in caso de no ser requerido deberá ser null.</param>
        /// <param name="request">Petición de la aplicación.</param>
        /// <returns>Devuelve el resultado de la operación.</returns>
        /// <remarks>
        /// Creación: 28/Octubre/2016
        /// </remarks>
        public CLS_ServerZeroClient.Response SendRequest(string ClientId, string ClientAlias, CLS_ServerZeroClient.Request request)
        {
           
            return SendRequest(ClientId, ClientAlias, request, 10);
        }

        /// <summary>
        /// Envía una petición al cliente por el Id de la aplicación.
        /// </summary>
        /// <param name="ClientId">Id de la aplicación receptora de la petición.</param>
        /// <param name="ClientAlias">Alias identificador de la petición, in caso de no ser requerido deberá ser null.</param>
        /// <param name="request">Petición de la aplicación.</param>
        /// <param name="WaitTime">Tiempo de espera en segundos de respuesta de la aplicación cliente.</param>
        /// <returns>Devuelve el resultado de la operación.</returns>
        /// <remarks>
        /// Creación: 07/Noviembre/2016
        /// </remarks>
        public CLS_ServerZeroClient.Response SendRequest(string ClientId, string ClientAlias, CLS_ServerZeroClient.Request request, int WaitTime)
        {
          
            CLS_StoredRequest_Info requestInfo = new CLS_StoredRequest_Info() { request = request };

            try
            {
                using (ManualResetEvent RequestReceivedDone = new ManualResetEvent(false))
                {
                    if (string.IsNullOrWhiteSpace(ClientId))
                    { throw new Exception("No se recibió el Id de la aplicación."); }
                    if (request == null)
                    { throw new Exception("No se recibió la petición que será enviada a la aplicación."); }
                    CLS_ConnectedClient ClientInfo = this.ConnectedClientBal.FindClient(ClientId, ClientAlias);
                    if (ClientInfo == null)
                    {
                        return new CLS_ServerZeroClient.Response()
                        {
                            OK = false,
                            Description = "No fue posible ponerse en contacto con la aplicación. Verifique que la aplicación se encuentre en ejecución y que el host remoto se encuentre conectado."
                        };
                    }

                    CLS_ServerZeroClient.MessageType MsgType = new CLS_ServerZeroClient.MessageType();
                    MsgType.Type = CLS_ServerZeroClient.eMessageType.REQUEST;
                   
                   
                    MsgType.Data = CLS_Json.SerializeObject(request);
                    
                    this.StoredRequestsBal.StoredRequestAdd(requestInfo);
                    string JsonData = CLS_Json.SerializeObject(MsgType);
                   
                    ClientInfo.Send(JsonData);

                    // Starts threading to control the response time.
                    Task<bool> TaskToKeepResponse = Task.Run(()
                        => {
                            DateTime startTime, limitTime;
                            try
                            {
                                startTime = DateTime.Now;
                                limitTime = startTime.AddSeconds(WaitTime);

                                while (true)
                                {
                                    try
                                    {
                                        // Validates if the attached request is already set
                                        if (requestInfo.response != null)
                                        { return false; }

                                        // Validates if the timeout has passed
                                        if (DateTime.Now > limitTime)
                                        { return true; }

                                        System.Threading.Thread.Sleep(10);

                                    }
                                    catch { }
                                }
                            }
                            finally
                            {
                                RequestReceivedDone.Set();
                            }
                        }
                        );

                    // Waits for data
                    RequestReceivedDone.WaitOne();

                    if (TaskToKeepResponse.Result == true)
                    //aquí expiro el tiempo de espera de respuesta de un proceso
                    {
                        return new CLS_ServerZeroClient.Response()
                        {
                            OK = false,
                            Description = "La aplicación tardó mucho en responder, verifique que siga funcionando correctamente." 
                        };

                    }

                    SATProcessCore.Global.Funciones.Log("SendRequest | " + ClientInfo.Id + " | " + ClientInfo.Alias + " ", "SendRequest");

                    if (requestInfo.response != null)
                    {
                        return requestInfo.response;
                    }
                    else
                    {
                        return new CLS_ServerZeroClient.Response()
                        {
                            OK = false,
                            Description = "La aplicación se encuentra en ejecución pero no devolvió una respuesta válida."
                        };
                    }


                }
            }
            catch (Exception ex)
            {
                Funciones.Log(string.Format("CLS_SocketServer.SendRequest: {0}", ex.Message), EventLogEntryType.Error, 0);
                SATProcessCore.Global.Funciones.Log("SendRequest : " + ex.Message + " ", "SendRequest");
                return new CLS_ServerZeroClient.Response()
                {
                    OK = false,
                    Description = string.Format("Ocurrió un problema inesperado: {0}", ex.Message)
                };
            }
            finally
            {
                if (requestInfo != null)
                { StoredRequestsBal.StoredRequestRemove(requestInfo); }
            }
        }

        /// <summary>
        /// Quita un cliente ZERO de la lista de clientes anónimos.
        /// </summary>
        /// <param name="ClientId"></param>
        public void AnonymousClient_Remove(string ClientId)
        {
            try
            {
                if (AnonymousClients.Contains(ClientId))
                { AnonymousClients.Remove(ClientId); }
            }
            catch { }
        }

        /// <summary>
        /// Agrega un cliente ZERO de la lista de clientes anónimos.
        /// </summary>
        /// <param name="ClientId"></param>
        public void AnonymousClient_Add(string ClientId)
        {
            try
            {
                if (!AnonymousClients.Contains(ClientId))
                { AnonymousClients.Add(ClientId); }
            }
            catch { }
        }
        #endregion

        #region Events

        /// <summary>
        /// Registra una nueva instancia de la aplicación cuando el cliente se ha conectado.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        /// <remarks>
        /// Creación: 29/Marzo/2016
        /// </remarks>
        private void Server_SocketAccepted(object sender, CLS_Server.SocketAcceptedEventHandler e)
        {
            try
            {
                CLS_ConnectedClient Client = new CLS_ConnectedClient(e.AcceptedClient);
                Funciones.Log("Server_SocketAccepted : " + Client.SocketId, "SocketEvents");

                if (Client.ClientSocket.Connected)
                {
                    // Subscribe events for the client
                    Client.OnReceive += Client_OnReceive;
                    Client.OnDisconnected += Client_OnDisconnected;

                    // Add the client to the connected clients list
                    ConnectedClientBal.ClientAdd(Client);
                }
                else
                {
                    Client.ClientSocket.Close();
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("Server_SocketAccepted: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Controla el evento de desconexión de los clientes del servidor y los remueve de la lista de conectados.
        /// </summary>
        /// <param name="sender"></param>
        /// <remarks>
        /// Creación: 12/Abril/2016
        /// </remarks>
        private void Client_OnDisconnected(CLS_ConnectedClient sender)
        {
            try
            {
                ConnectedClientBal.ClientRemove(sender.SocketId);
            }
            catch (Exception ex)
            {
                Funciones.Log("Client_OnDisconnected: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Procesa la información recibida del cliente según el tipo de mensaje.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="ReceivedMessage"></param>
        /// <remarks>
        /// Creación: 12/Abril/2016
        /// </remarks>
        private void Client_OnReceive(CLS_ConnectedClient sender, string ReceivedMessage)
        {
            try
            {
                CLS_ServerZeroClient.MessageType MsgType = CLS_Json.DeserializeObject(ReceivedMessage, typeof(CLS_ServerZeroClient.MessageType)) as CLS_ServerZeroClient.MessageType;

                switch (MsgType.Type)
                {
                    case CLS_ServerZeroClient.eMessageType.REGISTER_APPLICATION:
                        {
                            this.RegisterApplication(sender, MsgType.Data);
                        }
                        break;
                    case CLS_ServerZeroClient.eMessageType.REQUEST:
                        {
                            this.ClientRequest(sender, MsgType.Data);
                        }
                        break;
                    case CLS_ServerZeroClient.eMessageType.RESPONSE:
                        {
                            this.ClientResponse(sender, MsgType.Data);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("Client_OnReceive: " + ex.Message, EventLogEntryType.Error, 0);
            }
        }
        #endregion
    }
}
