using System;
using System.Collections.Generic;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.TcpSocket;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Local socket server where client applications register and exchange request and response
    /// messages.
    /// </summary>
    public class CLS_SocketServer
    {
        #region Propiedades
        

        /// <summary>
        /// Propiedad que se utiliza para almacenar la información de los clientes conectados
        /// </summary>
        public CLS_ConnectedClient_BAL ConnectedClientBal = CLS_ConnectedClient_BAL.GetInstance();

        public CLS_Server Server;

        private CLS_SolicitudesPendientes_BAL PendingRequests = new CLS_SolicitudesPendientes_BAL();

        private CLS_StoredRequests_BAL StoredRequestsBal = new CLS_StoredRequests_BAL();

        /// <summary>
        /// Kept as a list of strings; Add and Remove skip duplicates and missing entries.
        /// </summary>
        private List<string> AnonymousClients = new List<string>();

        private List<object> StoredExecuteTaskRequests = new List<object>();

        public int Port { get; set; }
        #endregion


        #region Metodos
        /// <summary>
        /// Each Start builds a new CLS_Server, so Restart never reuses a stopped instance.
        /// </summary>
        public void Start()
        {
            try
            {

                Server = new CLS_Server();
                Server.SocketAccepted += new EventHandler<CLS_Server.SocketAcceptedEventHandler>(Server_SocketAccepted);
                Server.Start(this.Port);


            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }

        public void Stop()
        {
            try
            {
                if (Server != null)
                {
                    // A new delegate for the same method and target removes the handler added in
                    // Start.
                    Server.SocketAccepted -= new EventHandler<CLS_Server.SocketAcceptedEventHandler>(Server_SocketAccepted);
                    Server.Stop();
                }

                // Runs even when Server is null, so the shared client list is emptied on every
                // Stop.
                ConnectedClientBal.DisconnectAllClients();

            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Stop and Start each log their own errors, so Restart always tries Start even after a
        /// failed Stop.
        /// </summary>
        public void Restart()
        {
            try
            {
                this.Stop();
                this.Start();
            }
            catch (Exception ex)
            {
                Funciones.Log(ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Procedimiento encargado de registrar una aplicación como activa dentro del servidor.
        /// El registro de una aplicación puede ser realizado por una aplicación anónima (cualquier aplicación que se conecte)
        /// o por una aplicación específica registrada (AuditaNET, AcuseNET, etc.).
        /// </summary>
        /// <param name="ConnClientInfo">Información de la aplicación conectada</param>
        /// <param name="Data">Datos suministrados en la petición</param>
        public void RegisterApplication(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                // The as cast gives null for a body of another type; the log line below
                // shows it empty and the check after it skips the registration.
                var ClientInfo = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Client_Info)) as CLS_ServerZeroClient.Client_Info;

                Funciones.Log("REGISTRO APPLICACION : " + ClientInfo?.Id + " | " + ClientInfo?.Alias + " - " + ClientInfo?.Name );

                // ConnClientInfo is tested twice; the second test changes nothing.
                if (ConnClientInfo != null && ClientInfo != null && ConnClientInfo != null)
                {
                    // The socket's record takes the identity the application sent, so later
                    // lookups by Id and Alias find it.
                    ConnClientInfo.Id = ClientInfo.Id;
                    ConnClientInfo.Module = ClientInfo.Module;
                    ConnClientInfo.Name = ClientInfo.Name;
                    ConnClientInfo.Description = ClientInfo.Description;
                    ConnClientInfo.Alias = ClientInfo.Alias;                                                


                    //La aplicación es específica.
                    if (ClientInfo.Id != "6a55630c-3de8-4c50-a809-068feec20faa")
                    {
                        //Se actualiza información del cliente conectado
                        ConnectedClientBal.UpdateBySocketId(ConnClientInfo);
                    }
                }    

            }
            catch (Exception ex)
            {
                Funciones.Log("RegisterApplication: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Procedimiento que recibe las peticiones enviadas por una aplicación conectada.
        /// </summary>
        /// <param name="ConnClientInfo">Información de la aplicación conectada</param>
        /// <param name="Data">Datos suministrados en la petición</param>
        public void ClientRequest(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                var Request = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Request)) as CLS_ServerZeroClient.Request;
               
                switch (Request.ResquestType)
                {
                    //StatusRequest desde el monitor
                    case CLS_ServerZeroClient.eRequestType.StatusRequest:
                        {
                            // For StatusRequest the Id carries a command name, not a unique
                            // request id.
                            switch (Request.Id)
                            {

                                ///Este es un checkup de monitoreo que debería enviarse frecuentemente
                                case "GET_CONNECTED_CLIENTS":
                                    {

                                        break;
                                    }

                                case "SEND_MONITORING_STATUS":
                                    {
                                        break;
                                    }

                                case "SEND_NOT_MONITORING_STATUS":
                                    {
                                        break;
                                    }
                                default:
                                    break;
                            }
                            break;
                        }
                    //ExecOrder - se manda a llamar desde la aplicación cliente
                    case CLS_ServerZeroClient.eRequestType.ExecOrder:
                        {
                            break;
                        }
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("ClientRequest: "+ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Procedimiento que recibe las respuestas enviadas por una aplicación conectada.
        /// </summary>
        /// <param name="ConnClientInfo">Información de la aplicación conectada</param>
        /// <param name="Data">Datos suministrados en la petición</param>
        public void ClientResponse(CLS_ConnectedClient ConnClientInfo, string Data)
        {
            try
            {
                //Se desserializa el objeto response
                var Response = CLS_Json.DeserializeObject(Data, typeof(CLS_ServerZeroClient.Response)) as CLS_ServerZeroClient.Response;

                // The request sent with this id gets the response, which ends its wait in SendRequest.
                CLS_StoredRequest_Info requestInfo = StoredRequestsBal.FindStoredRequestInfo(Response.RequestId);
                if (requestInfo != null)
                    requestInfo.response = Response;
            }
            catch (Exception ex)
            {
                Funciones.Log("ClientResponse: "+ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }
        
        /// <summary>
        /// Procedimiento que se encarga de mandar una petición a la aplicación cliente
        /// </summary>
        /// <param name="ClientId">Id del cliente a enviar</param>
        /// <param name="ClientAlias">Alias del cliente a enviar</param>
        /// <param name="request">Objeto Request con altributos de la petición</param>
        /// <returns></returns>
        public  CLS_ServerZeroClient.Response SendRequest(string ClientId, string ClientAlias, CLS_ServerZeroClient.Request request)
        {
            // Uses a 10 second wait.
            return SendRequest(ClientId, ClientAlias, request, 10);
        }


        /// <summary>
        /// Se envia request con tiempo de espera personalizado
        /// </summary>
        /// <param name="ClientId">ID del cliente a enviar</param>
        /// <param name="ClientAlias">Alias del cliente a enviar</param>
        /// <param name="request">Request Object con todos los parámetros de la petición</param>
        /// <param name="WaitTime">Tiempo en segundos que la aplicación espera a que se mande la respuesta</param>
        /// <returns></returns>
        public CLS_ServerZeroClient.Response SendRequest(string ClientId, string ClientAlias, CLS_ServerZeroClient.Request request, int WaitTime)
        {

            // Created before the try so the finally can always remove it from the stored list.
            CLS_StoredRequest_Info requestInfo = new CLS_StoredRequest_Info {request = request };

            try
            {
                //RequestReceivedDone es una variable del método SendRequest que se usa para recibir las respuestas de las aplicaciones clientes
                using (System.Threading.ManualResetEvent RequestReceivedDone = new System.Threading.ManualResetEvent(false))
                {
                    //Se verifican que tenga el Id requerido
                    if (string.IsNullOrWhiteSpace(ClientId))
                    {
                        throw new Exception("No se recibió el Id de la aplicación.");
                    }
                    
                    //Se verifica que no esté vacío el objeto request                    
                    if (request == null)
                    {
                        throw new Exception("No se recibió la petición que será enviada a la aplicación.");
                    }


                    //Se obtiene la información del cliente conectado.
                    CLS_ConnectedClient ClientInfo = ConnectedClientBal.FindClient(ClientId, ClientAlias);

                    //Cuando no encuentra el cliente
                    if (ClientInfo == null)
                    {
                        return new CLS_ServerZeroClient.Response { OK = false, Description = "No fue posible ponerse en contacto con la aplicación. Verifique que la aplicación se encuentre en ejecución y que el host remoto se encuentre conectado." };
                    }

                    // The request is serialized twice: once as the Data string, then wrapped in a
                    // MessageType with Type Request.
                    var RequestMessage = CLS_Json.SerializeObject(new CLS_ServerZeroClient.MessageType { Type = CLS_ServerZeroClient.eMessageType.Request, Data = CLS_Json.SerializeObject(request) });



                    StoredRequestsBal.StoredRequestAdd(requestInfo);

                    /*Mandamos la petición*/
                    ClientInfo.Send(RequestMessage);



                    //Se crea la tarea para recibir la respuesta del cliente
                    //Es de tipo Bool; true cuando es Timeout y false cuando no la es
                    var Task = System.Threading.Tasks.Task.Run(delegate () {

                        try
                        {
                            /*Variables del objeto Task que contadas milisegundos*/
                            DateTime DtEnd = DateTime.Now;  //Fecha y hora en que se inicia el contador

                            // With WaitTime 10, a send at 12:00:00 times out once the clock passes
                            // 12:00:10.
                            DtEnd = DtEnd.AddSeconds(WaitTime); //Se suman los segundos

                            while (true)
                            {
                                try
                                {
                                    if (requestInfo.response != null)
                                    {
                                        return false;
                                    }

                                    if (DateTime.Now > DtEnd) //Timeout
                                    {
                                        return true;
                                    }

                                    System.Threading.Thread.Sleep(10);
                                }
                                catch
                                {
                                }
                            }
                        }
                        finally
                        {
                            // Set in finally, so the wait below is released even if the task
                            // throws.
                            RequestReceivedDone.Set();
                        }
                    });

                    // After this, Task.Result is ready or about to be, so reading it below does
                    // not wait long.
                    RequestReceivedDone.WaitOne();

                    //Cuando la tarea se tarda más de lo especificado (Time Out)
                    if (Task.Result == true)
                    {
                        return new CLS_ServerZeroClient.Response { OK = false, Description = "La aplicación tardó mucho en responder, verifique que siga funcionando correctamente." };
                    }

                    Funciones.Log("SendRequest | " + ClientInfo.Id + " | "+ClientInfo.Alias + " ", "SendRequest");

                    // Can be null here only if the loop ended without a response or a timeout.
                    if (requestInfo.response != null)
                    {
                        return requestInfo.response;
                    }
                    return new CLS_ServerZeroClient.Response { OK = false, Description = "La aplicación se encuentra en ejecución pero no devolvió una respuesta válida." };

                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"CLS_SocketServer.SendRequest: {ex.Message}", System.Diagnostics.EventLogEntryType.Error, 0);
                Funciones.Log("SendRequest : " + ex.Message + " ", "SendRequest");
                
                return new CLS_ServerZeroClient.Response { OK = false, Description = $"Ocurrió un problema inesperado: {ex.Message}" };
            }
            finally
            {
                if (requestInfo != null)
                {
                    // The stored entry is removed whether the call returned, timed out or failed.
                    StoredRequestsBal.StoredRequestRemove(requestInfo);
                }

            }
        }
       

        /// <summary>
        /// Método que recibe la información de un cliente y lo remueve de la lista AnonymousClients
        /// </summary>
        /// <param name="ClientId"></param>
        public void AnonymousClient_Remove(string ClientId)
        {
            try
            {
                if (AnonymousClients.Contains(ClientId))
                {
                    AnonymousClients.Remove(ClientId);
                }
            }
            catch{ }
        }

        /// <summary>
        /// Método que recibe la información de un cliente y lo agrega a la lista AnonymousClients
        /// </summary>
        /// <param name="ClientId"></param>
        public void AnonymousClient_Add(string ClientId)
        {
            try
            {
                if (!AnonymousClients.Contains(ClientId))
                {
                    AnonymousClients.Add(ClientId);
                }
            }
            catch { }
        }
        #endregion


        #region Eventos
        /// <summary>
        /// Este evento se ejecuta cuando el servidor acepta la conexión de un cliente
        /// </summary>
        /// <param name="sender">Servidor que acepta la conexión</param>
        /// <param name="e">Datos del socket aceptado</param>
        private void Server_SocketAccepted(object sender, CLS_Server.SocketAcceptedEventHandler e)
        {
            // Only sockets still connected at accept time get handlers and enter the shared list.
            try
            {
                var AcceptedClient = new CLS_ConnectedClient(e.AcceptedClient);

                Funciones.Log("Server_SocketAccepted : " + AcceptedClient.SocketId, "SocketEvents");

                if (AcceptedClient.ClientSocket.Connected)
                {
                    AcceptedClient.OnReceive += new CLS_ConnectedClient.ClientReceiveHandler(Client_OnReceive);
                    AcceptedClient.OnDisconnected += new CLS_ConnectedClient.ClientDisconnectHandler(Client_OnDisconnected);

                    //Agrega el cliente a la lista
                    ConnectedClientBal.ClientAdd(AcceptedClient);
                }
                else
                {
                    AcceptedClient.ClientSocket.Close();
                }

            }
            catch (Exception ex)
            {
                Funciones.Log("Server_SocketAccepted: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }


        /// <summary>
        /// Este evento se ejecuta cuando un cliente se desconecta del servidor
        /// </summary>
        /// <param name="sender">Cliente conectado</param>
        private void Client_OnDisconnected(CLS_ConnectedClient sender)
        {
            try
            {

                //ANTES DE IR A REMOVER EL CLIENTE SE RECUPERA SU ALIAS
                CLS_ConnectedClient cliente = ConnectedClientBal.FindClientBySocket(sender.SocketId);

                if (cliente != null && cliente.Alias != null && !String.IsNullOrWhiteSpace(cliente.Alias))
                {   
                    Funciones.Log("Client_OnDisconnected : " + cliente.Alias, "SocketEvents");

                   /// Se comprueba si el cliente desconectado es un subproceso del CFDI Descarga por Solicitud

                   if(cliente.Alias.Contains("DESCARGA"))
                    {
                        CLS_DescargasPendientes_BAL obj_Subproceso = new CLS_DescargasPendientes_BAL();
                        obj_Subproceso.Remove(cliente.Id);
                    }

                   if (cliente.Alias.Contains("EXTRACCION"))
                    {
                        CLS_ExtraccionesPendientes_BAL obj_Subproceso = new CLS_ExtraccionesPendientes_BAL();
                        obj_Subproceso.Remove(cliente.Id);
                    }

                    if (cliente.Alias.Contains("IMPORTACION"))
                    {
                        CLS_ImportacionesPendientes_BAL obj_Subproceso = new CLS_ImportacionesPendientes_BAL();
                        obj_Subproceso.Remove(cliente.Id);
                    }

                }

                //Elimina de la lista el cliente desconectado
                ConnectedClientBal.ClientRemove(sender.SocketId);

            }
            catch (Exception ex)
            {
                Funciones.Log("Client_OnDisconnected: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
        }


        /// <summary>
        /// Este evento se ejecuta cuando al momento de leer se recibe algún mensaje del cliente
        /// 
        /// <para>El mensaje debe ser un JSON pero lo único que contiene son valores como la finalidad de ser rápido la integración</para>
        /// </summary>
        /// <param name="sender">Propiedades del cliente conectado</param>
        /// <param name="ReceivedMessage">JSON trasferido en el buffer</param>
        private void Client_OnReceive(CLS_ConnectedClient sender, string ReceivedMessage)
        {
            try
            {
                var received = CLS_Json.DeserializeObject(ReceivedMessage, typeof(CLS_ServerZeroClient.MessageType)) as CLS_ServerZeroClient.MessageType;

                switch (received.Type)
                {
                    case CLS_ServerZeroClient.eMessageType.Registration: //Este evento registra a la aplicación cada vez que se conecta
                        {
                            RegisterApplication(sender, received.Data);
                            break;
                        }
                    case CLS_ServerZeroClient.eMessageType.Request:
                        {                           
                            ClientRequest(sender, received.Data);
                            break;
                        }
                    case CLS_ServerZeroClient.eMessageType.Response:
                        {

                            ClientResponse(sender, received.Data);
                            break;
                        }
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("Client_OnReceive: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);

            }
        }
        #endregion

    }
}
