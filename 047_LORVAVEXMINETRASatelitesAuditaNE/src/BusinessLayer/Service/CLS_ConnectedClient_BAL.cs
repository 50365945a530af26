/*
 * Keeps the process-wide list of connected socket clients in one lazily created instance, reached
 * through GetInstance. Every method that reads or changes the list locks on the list itself, so
 * additions, removals, lookups and DisconnectAllClients do not interleave. Lookups match on
 * SocketId, Id, Alias or Name. Two fixed id strings are handled specially: for them a match also
 * needs the client's endpoint to be the loopback address. Single lookups return the first match or
 * null, the list searches return a new List, and failures are rethrown with a prefixed message.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LORVAVEX.EVRERA.TcpSocket;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_ConnectedClient_BAL
    {
        /// <summary>
        /// Created by the first GetInstance call and never reset, so every caller afterwards shares
        /// the same list.
        /// </summary>
        static CLS_ConnectedClient_BAL _ConnectedClient_BAL;

        /// <summary>
        /// A private constructor forces callers through GetInstance.
        /// </summary>
        private CLS_ConnectedClient_BAL() { }

        public static CLS_ConnectedClient_BAL GetInstance()
        {
            if (_ConnectedClient_BAL == null)
            {
                _ConnectedClient_BAL = new CLS_ConnectedClient_BAL();
            }
            return _ConnectedClient_BAL;
        }

        /// <summary>
        /// Serves as both the storage and the lock object for every method below, and is never
        /// reassigned, so all of them lock on the same instance.
        /// </summary>
        private List<CLS_ConnectedClient> ConnectedClients = new List<CLS_ConnectedClient>();

        /// <summary>
        /// No duplicate check is made: adding a second client with the same SocketId leaves two
        /// entries, and ClientRemove then removes only the first.
        /// </summary>
        public void ClientAdd(CLS_ConnectedClient Client)
        {
            try
            {
                lock (ConnectedClients)
                {
                    ConnectedClients.Add(Client);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ClientAdd: {0}", ex.Message));
            }
        }

        /// <summary>
        /// A blank or null SocketId is ignored, and an unknown one changes nothing. The comparison
        /// is exact and case-sensitive.
        /// </summary>
        public void ClientRemove(string SocketId)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(SocketId))
                {
                    lock (ConnectedClients)
                    {
                        CLS_ConnectedClient client = ConnectedClients.Find(x => x.SocketId == SocketId);
                        if (client != null)
                        {
                            ConnectedClients.Remove(client);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ClientRemove: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Close is attempted only for clients that have a socket. Each close runs in its own try
        /// so that one failure does not stop the rest, and the list is emptied afterwards either
        /// way.
        /// </summary>
        public void DisconnectAllClients()
        {
            try
            {
                lock (ConnectedClients)
                {
                    if (ConnectedClients != null && ConnectedClients.Count > 0)
                    {
                        foreach (CLS_ConnectedClient Client in ConnectedClients)
                        {
                            try
                            {
                                if (Client.ClientSocket != null)
                                {
                                    Client.Close();
                                }
                            }
                            catch { }
                        }
                        ConnectedClients.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("DisconnectAllClients: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Holds the lock only while reading the count, so the answer can change as soon as it
        /// returns.
        /// </summary>
        public bool ThereAreClientsConnected()
        {
            lock (ConnectedClients)
            {
                return ConnectedClients != null && ConnectedClients.Count > 0;
            }
        }

        /// <summary>
        /// Ignores case and trims the requested name but not the stored one: "alpha " finds a
        /// client named "ALPHA", while a stored " alpha" would not match. A blank name returns
        /// null.
        /// </summary>
        public CLS_ConnectedClient FindClientByName(string ClientName)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(ClientName))
                {
                    lock (ConnectedClients)
                    {
                        if (ConnectedClients != null && ConnectedClients.Count > 0)
                        {
                            return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                            {
                                return !string.IsNullOrWhiteSpace(Client.Name) && Client.Name.Equals(ClientName.Trim(), StringComparison.OrdinalIgnoreCase);
                            });
                        }
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClientByName: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Ids are compared exactly, ignoring case. For the two fixed ids the alias is ignored and
        /// the client must be connected from the loopback address. For any other id, a blank alias
        /// matches on id alone, while a given alias must also match after both sides are trimmed,
        /// ignoring case.
        /// </summary>
        public CLS_ConnectedClient FindClient(string ClientId, string ClientAlias)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(ClientId))
                {
                    lock (ConnectedClients)
                    {
                        if (ConnectedClients != null && ConnectedClients.Count > 0)
                        {
                            // Se debe tener cuidado con los equipos que utilizan administrador de monitoreo, y que al mismo tiempo
                            // se encuentran ejecutando un comando, si el equipo pierde la conexion durante este proceso no se reconectan
                            if (ClientId == "f4511e68-5489-47c4-ba17-c520719d3150" || ClientId == "ca7835cd-da36-4689-b4f8-a58d486c8563") // IdMonitoring
                            {
                                return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                {
                                    return !string.IsNullOrWhiteSpace(Client.Id) && Client.Id.Equals(ClientId, StringComparison.OrdinalIgnoreCase) && Client.EndPoint.Address.ToString() == "127.0.0.1";
                                });
                            }
                            else
                            {
                                if (string.IsNullOrWhiteSpace(ClientAlias))
                                {
                                    return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                    {
                                        return !string.IsNullOrWhiteSpace(Client.Id) && Client.Id.Equals(ClientId, StringComparison.OrdinalIgnoreCase);
                                    });
                                }
                                else
                                {
                                    return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                    {
                                        return !string.IsNullOrWhiteSpace(Client.Id) && !string.IsNullOrWhiteSpace(Client.Alias) && Client.Id.Equals(ClientId, StringComparison.OrdinalIgnoreCase) && Client.Alias.Trim().Equals(ClientAlias.Trim(), StringComparison.OrdinalIgnoreCase);
                                    });
                                }
                            }
                        }
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClient: {0}", ex.Message));
            }
        }
        /// <summary>
        /// For ids other than the two fixed ones, returns the first client whose SocketId equals
        /// the argument, ignoring case; a blank SocketId returns null.
        /// </summary>
        public CLS_ConnectedClient FindClientBySocket(string SocketId)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(SocketId))
                {
                    lock (ConnectedClients)
                    {
                        if (ConnectedClients != null && ConnectedClients.Count > 0)
                        {
                            // Se debe tener cuidado con los equipos que utilizan administrador de monitoreo, y que al mismo tiempo
                            // se encuentran ejecutando un comando, si el equipo pierde la conexion durante este proceso no se reconectan
                            if (SocketId == "f4511e68-5489-47c4-ba17-c520719d3150" || SocketId == "ca7835cd-da36-4689-b4f8-a58d486c8563") // IdMonitoring
                            {
                                return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                {
                                    return !string.IsNullOrWhiteSpace(Client.Id) && Client.SocketId.Equals(SocketId, StringComparison.OrdinalIgnoreCase) && Client.EndPoint.Address.ToString() == "127.0.0.1";
                                });
                            }
                            else
                            {
                                return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                {
                                    return !string.IsNullOrWhiteSpace(Client.SocketId) && Client.SocketId.Equals(SocketId, StringComparison.OrdinalIgnoreCase);
                                });
                            }
                        }
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClient: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Substring form of FindClient. Contains is case-sensitive, so ClientId "ab" matches a
        /// stored id "xabx" but not "XABX".
        /// </summary>
        public CLS_ConnectedClient FindClientContains(string ClientId, string ClientAlias)
        {
            try
            {
                if (!string.IsNullOrWhiteSpace(ClientId))
                {
                    lock (ConnectedClients)
                    {
                        if (ConnectedClients != null && ConnectedClients.Count > 0)
                        {
                            // Se debe tener cuidado con los equipos que utilizan administrador de monitoreo, y que al mismo tiempo
                            // se encuentran ejecutando un comando, si el equipo pierde la conexion durante este proceso no se reconectan
                            if (ClientId == "f4511e68-5489-47c4-ba17-c520719d3150" || ClientId == "ca7835cd-da36-4689-b4f8-a58d486c8563") // IdMonitoring
                            {
                                return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                {
                                    return !string.IsNullOrWhiteSpace(Client.Id) && Client.Id.Contains(ClientId) && Client.EndPoint.Address.ToString() == "127.0.0.1";
                                });
                            }
                            else
                            {
                                if (string.IsNullOrWhiteSpace(ClientAlias))
                                {
                                    return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                    {
                                        return !string.IsNullOrWhiteSpace(Client.Id) && Client.Id.Contains(ClientId);
                                    });
                                }
                                else
                                {
                                    return ConnectedClients.Find(delegate (CLS_ConnectedClient Client)
                                    {
                                        // Because && binds tighter than ||, a client matches when
                                        // it has an alias and its id contains ClientId, or when
                                        // its alias contains the trimmed ClientAlias. A client
                                        // with an unrelated id can therefore be returned on its
                                        // alias alone.
                                        return !string.IsNullOrWhiteSpace(Client.Id) && !string.IsNullOrWhiteSpace(Client.Alias) && Client.Id.Contains(ClientId) || !string.IsNullOrWhiteSpace(Client.Alias) && Client.Alias.Trim().Contains(ClientAlias.Trim());
                                    });
                                }
                            }
                        }
                    }
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClient: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Replaces the first stored entry with the same SocketId by the object passed in. It
        /// returns false when Client is null or when no entry shares its SocketId.
        /// </summary>
        public bool UpdateBySocketId(CLS_ConnectedClient Client)
        {
            try
            {
                lock (ConnectedClients)
                {
                    int ConnectedClientIndex = Client != null ? ConnectedClients.FindIndex(x => x.SocketId == Client.SocketId) : -1;
                    if (ConnectedClientIndex >= 0)
                    {
                        ConnectedClients[ConnectedClientIndex] = Client;
                        return true;
                    }
                    else { return false; }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClient: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Returns the clients whose alias contains the trimmed Proceso, case-sensitive. FindAll
        /// always returns a list, so the result is never null; a blank Proceso gives an empty list.
        /// </summary>
        public List<CLS_ConnectedClient> FindClientsByProcess(string Proceso)
        {
            try
            {
                List<CLS_ConnectedClient> Clientes = new List<CLS_ConnectedClient>();
                if (!string.IsNullOrWhiteSpace(Proceso))
                {
                    lock (ConnectedClients)
                    {
                        Clientes = ConnectedClients.FindAll(delegate (CLS_ConnectedClient Client)
                            {
                                return !string.IsNullOrWhiteSpace(Client.Alias) && Client.Alias.Contains(Proceso.Trim());
                            });
                        if (ConnectedClients != null && ConnectedClients.Count > 0)
                        {
                            if (Clientes != null)
                            {
                                return ConnectedClients.FindAll(delegate (CLS_ConnectedClient Client)
                                {
                                    return !string.IsNullOrWhiteSpace(Client.Alias) && Client.Alias.Contains(Proceso.Trim());
                                });
                            }
                            else { return Clientes; }
                        }
                    }
                }
                return Clientes;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClientByName: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Performs the same alias-substring search as FindClientsByProcess. For example, IdAlias "
        /// 42 " is trimmed to "42" and matches the aliases "A42" and "420" but not "4-2".
        /// </summary>
        public List<CLS_ConnectedClient> FindClientsByIdAlias(string IdAlias)
        {
            try
            {
                List<CLS_ConnectedClient> Clientes = new List<CLS_ConnectedClient>();
                if (!string.IsNullOrWhiteSpace(IdAlias))
                {
                    lock (ConnectedClients)
                    {
                        if (ConnectedClients != null && ConnectedClients.Count > 0)
                        {
                            Clientes = ConnectedClients.FindAll(delegate (CLS_ConnectedClient Client)
                            {
                                return !string.IsNullOrWhiteSpace(Client.Alias) && Client.Alias.Contains(IdAlias.Trim());
                            });
                            if (Clientes != null)
                            {
                                return ConnectedClients.FindAll(delegate (CLS_ConnectedClient Client)
                                {
                                    return !string.IsNullOrWhiteSpace(Client.Alias) && Client.Alias.Contains(IdAlias.Trim());
                                });
                            }
                            else { return Clientes; }
                        }
                    }
                }
                return Clientes;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("FindClientByName: {0}", ex.Message));
            }
        }
    }
}
