/*
 * Talks to the statistical web service to record product verification checks and to read a
 * product's last verification time. Each call builds a fresh CLS_CustomChannelFactory only to
 * borrow its endpoint binding and address. It then raises the timeouts and message size and
 * creates a ServiceClient with the username and password given to the constructor. Errors are
 * rethrown with the method name as a prefix. The list overload of SubmitCheck instead counts
 * per-item failures on the items and keeps going.
 */
using System;
using System.Collections.Generic;
using SATProcessCore.StatisticalService;
using System.ServiceModel;
using LORVAVEX.EVRERA.BusinessLayer;

namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_StatisticalService
    {
        /// <summary>
        /// The setter is private, but the object it holds keeps public properties, so the username
        /// and password can still be changed through it.
        /// </summary>
        public ClientCredentials Credentials { get; private set; } = new ClientCredentials();

        public CLS_StatisticalService(string username, string password)
        {
            Credentials.Username = username;
            Credentials.Password = password;
        }

        /// <summary>
        /// Makes one attempt with no retry and returns whatever id the service gives, including 0
        /// or less, without checking it.
        /// </summary>
        public int SubmitCheck(StatisticalService.CLS_ProductCheck_Info check_info)
        {
            try
            {
                int inserted_id;

                CLS_CustomChannelFactory<IService> ws_factory = new CLS_CustomChannelFactory<IService>();

                // The factory's binding is changed in place: send 30 minutes, close 10, open 1,
                // and replies up to 5,242,880 bytes. A binding of another type makes the as cast
                // null, and the next line then throws.
                WSHttpBinding my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                ServiceClient ws_client = new ServiceClient(my_binding, ws_factory.Endpoint.Address);
                try
                {
                    ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                    ws_client.ClientCredentials.UserName.Password = Credentials.Password;

                    inserted_id = ws_client.SubmitCheck(check_info);
                }
                finally
                {
                    // The client is closed only when it reached Opened; any other client is aborted,
                    // since Close on a faulted one would throw and hide the first error.
                    if (ws_client.State == CommunicationState.Opened) { ws_client.Close(); }
                    else { ws_client.Abort(); }
                }

                return inserted_id;
            }
            catch (Exception ex)
            {
                throw new Exception("SubmitCheck: " + ex.Message);
            }
        }

        /// <summary>
        /// Sends each check on one client, replaced by a fresh one when a failure faults it, and
        /// updates the same list objects in place: Id on success, Reintentos incremented on a
        /// non-positive id or any failure. The returned list is the one passed in.
        /// </summary>
        public List<CLS_ProductCheck_Info> SubmitCheck(List<CLS_ProductCheck_Info> ListCheck_info)
        {
            try
            {
                // A single client serves the whole list, so the binding and credentials are set up
                // once before the loop.
                CLS_CustomChannelFactory<IService> ws_factory = new CLS_CustomChannelFactory<IService>();
                WSHttpBinding my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                ServiceClient ws_client = new ServiceClient(my_binding, ws_factory.Endpoint.Address);
                ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                ws_client.ClientCredentials.UserName.Password = Credentials.Password;
                int inserted_id;
                try
                {
                    // A null list throws here. The exception passes through the finally block and
                    // is rethrown with the SubmitCheck prefix.
                    foreach (CLS_ProductCheck_Info item in ListCheck_info)
                    {
                        try
                        {
                            // Only these six fields are copied into a plain service-type object,
                            // so Reintentos, isNew and any existing Id are not sent.
                            StatisticalService.CLS_ProductCheck_Info check_info = new StatisticalService.CLS_ProductCheck_Info
                            {
                                Hash = item.Hash,
                                Producto = item.Producto,
                                LicenciaMinetra = item.LicenciaMinetra,
                                LicenciaProducto = item.LicenciaProducto,
                                FechaVerificacion = item.FechaVerificacion,
                                Referencia = item.Referencia

                            };
                            inserted_id = ws_client.SubmitCheck(check_info);
                            // For example, an item with Reintentos 2 that gets id 0 back ends at 3
                            // and keeps its old Id. An item that gets 57 back has Id 57 and
                            // Reintentos unchanged.
                            if (inserted_id > 0)
                                item.Id = inserted_id;
                            else
                                item.Reintentos++;
                        }
                        catch
                        {
                            // One failed item does not stop the loop; a client faulted by this error
                            // is replaced by a fresh one for the rest.
                            item.Reintentos++;
                            if (ws_client.State == CommunicationState.Faulted)
                            {
                                ws_client.Abort();
                                ws_client = new ServiceClient(my_binding, ws_factory.Endpoint.Address);
                                ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                                ws_client.ClientCredentials.UserName.Password = Credentials.Password;
                            }
                        }
                    }
                }
                finally
                { if (ws_client.State == CommunicationState.Opened) ws_client.Close(); else ws_client.Abort(); }

                return ListCheck_info;
            }
            catch (Exception ex)
            {
                throw new Exception("SubmitCheck: " + ex.Message);
            }
        }



        /// <summary>
        /// Makes one attempt, like the single SubmitCheck. The date is whatever the service returns
        /// for the product name and hash, and any failure is rethrown with the method name.
        /// </summary>
        public DateTime GetLastProductVerification(string product_name, string hash)
        {
            try
            {
                DateTime lastverification;
                CLS_CustomChannelFactory<IService> ws_factory = new CLS_CustomChannelFactory<IService>();
                
                WSHttpBinding my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                ServiceClient ws_client = new ServiceClient(my_binding, ws_factory.Endpoint.Address);
                try
                {
                    ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                    ws_client.ClientCredentials.UserName.Password = Credentials.Password;

                    lastverification = ws_client.GetLastProductVerification(product_name, hash);
                }
                finally
                {
                    if (ws_client.State == CommunicationState.Opened) { ws_client.Close(); }
                    else { ws_client.Abort(); }
                }
                return lastverification;
            }
            catch (Exception ex)
            {
                throw new Exception("GetLastProductVerification: " + ex.Message);
            }
        }

        /// <summary>
        /// Separate from the class of the same name in CLS_SATProcessWS. It only holds the two
        /// strings copied into each client.
        /// </summary>
        public class ClientCredentials
        {
            public string Username { get; set; }
            public string Password { get; set; }
        }

        /// <summary>
        /// Extends the service's check type with local fields. The list SubmitCheck reads the
        /// inherited fields and writes Id and Reintentos.
        /// </summary>
        public class CLS_ProductCheck_Info : StatisticalService.CLS_ProductCheck_Info
        {
            /// <summary>
            /// Increased by one for each failed send in the list SubmitCheck and never reset by
            /// this class.
            /// </summary>
            public int Reintentos { get; set; }
            public bool isNew { get; set; }
        }

    }
}
