/*
 * Wraps calls to the SATProcess web service that save global balances, user requests, historical
 * configurations and projects, and that read them back. Every call builds a fresh
 * CLS_CustomChannelFactory only to borrow its endpoint binding and address. It then raises the
 * binding's timeouts and message size and creates a SATProcessServiceClient carrying the username
 * and password given to the constructor. Most methods retry up to ten times with five seconds
 * between attempts and return 0, false or null rather than throw. SaveCuadresGlobales makes one
 * attempt and throws instead. CloseClient ends each client after its attempt.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.Global;
using SATProcessCore.SATProcessWS;
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceModel;
using System.Threading;

namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_SATProcessWS
    {

        public ClientCredentials Credentials { get; set; } = new ClientCredentials();

        /// <summary>
        /// The credentials are kept in plain properties and copied into every client created later.
        /// </summary>
        public CLS_SATProcessWS(string username, string password)
        {
            Credentials.Username = username;
            Credentials.Password = password;
        }

        /// <summary>
        /// Sends the balances text in a single attempt with no retry. The client is closed in the
        /// finally block before the exception handler runs, and every failure is rethrown as a new
        /// exception.
        /// </summary>
        public int[] SaveCuadresGlobales(string CuadresGlobalesInfo)
        {
            try
            {
                int[] inserted_id;

                CLS_CustomChannelFactory<ISATProcessService> ws_factory = new CLS_CustomChannelFactory<ISATProcessService>();

                // The binding belongs to the factory and is changed in place: send 30 minutes,
                // close 10, open 1, and replies up to 5 × 1024 × 1024 = 5,242,880 bytes. The as
                // cast yields null for a binding of another type, and the next line would then
                // throw.
                WSHttpBinding my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                SATProcessServiceClient ws_client = new SATProcessServiceClient(my_binding, ws_factory.Endpoint.Address);
                try
                {
                    ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                    ws_client.ClientCredentials.UserName.Password = Credentials.Password;

                    inserted_id = ws_client.SaveCuadresGlobales(CuadresGlobalesInfo);
                }
                finally
                {
                    CloseClient(ws_client);
                }

                return inserted_id;
            }
            catch (Exception ex)
            {
                // A rejected login arrives as the inner exception. Its message is compared
                // upper-cased and trimmed, so case and surrounding spaces do not matter, and it is
                // replaced by a message without the accent.
                if (ex.InnerException != null && ex.InnerException.Message.ToUpper().Trim() == "CREDENCIALES NO VÁLIDAS.")
                {
                    throw new Exception("CREDENCIALES NO VALIDAS");
                }
                else
                {
                    throw new Exception("SaveCuadresGlobales: " + ex.Message);

                }

            }
        }

        /// <summary>
        /// Makes up to ten attempts and sleeps five seconds after each failure except the last, so
        /// a call that always fails waits 9 × 5 = 45 seconds plus the time of the calls themselves.
        /// A returned id of 0 or less counts as a failure and is retried. After ten failures the
        /// method returns the id from the last attempt, which is 0 or less, or 0 if every attempt
        /// threw. The outer catch only sees errors raised before the loop, such as a failed factory
        /// or binding setup.
        /// </summary>
        public int SaveSolicitudUsuario(CLS_SolicitudUsuario_Info SolicitudUsuarioInfo)
        {
            try
            {
                int inserted_id = 0;

                CLS_CustomChannelFactory<ISATProcessService> ws_factory = new CLS_CustomChannelFactory<ISATProcessService>();

                WSHttpBinding my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                int retries = 10;

                while (retries > 0)
                {
                    SATProcessServiceClient ws_client = null;
                    try
                    {
                        // A new client is built for each attempt, because a WCF client that
                        // faulted on the previous try cannot be reused. The binding and address
                        // are shared across attempts.
                        ws_client = new SATProcessServiceClient(my_binding, ws_factory.Endpoint.Address);
                        ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                        ws_client.ClientCredentials.UserName.Password = Credentials.Password;
                        inserted_id = ws_client.SaveSolicitudUsuario(SolicitudUsuarioInfo);
                        if (inserted_id <= 0)
                        {
                            throw new Exception("Error al intentar guardar registro");
                        }

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        // Runs after the catch block, including its five-second sleep, and also
                        // after the break on success. ws_client is still null when the client
                        // constructor itself threw.
                        CloseClient(ws_client);
                    }
                }

                return inserted_id;
            }
            catch (Exception ex)
            {
                Funciones.Log("SaveSolicitudUsuario: " + ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// Uses the same ten-attempt scheme as SaveSolicitudUsuario: an id of 0 or less is retried,
        /// and after the last attempt that id, or 0, is returned.
        /// </summary>
        public int SaveHistoricalConfiguration(CLS_HistoricalConfiguration_Info historicalConfiguration)
        {
            try
            {
                int inserted_id = 0;

                var ws_factory = new CLS_CustomChannelFactory<ISATProcessService>();

                var my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                int retries = 10;

                while (retries > 0)
                {
                    SATProcessServiceClient ws_client = null;
                    try
                    {
                        ws_client = new SATProcessServiceClient(my_binding, ws_factory.Endpoint.Address);
                        ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                        ws_client.ClientCredentials.UserName.Password = Credentials.Password;
                        inserted_id = ws_client.SaveHistoricalConfiguration(historicalConfiguration);
                        if (inserted_id <= 0)
                        {
                            throw new Exception("Error al intentar guardar registro");
                        }

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }

                return inserted_id;
            }
            catch (Exception ex)
            {
                Funciones.Log("SaveHistoricalConfiguration: " + ex.Message);
                return 0;
            }
        }

        /// <summary>
        /// Copies the local historics configuration into the service's contract type without
        /// calling the service. Any exception, such as a null project list, a non-numeric
        /// CONFIG.ProjectCode or an empty DaysOfMonth, is logged and makes the whole result null.
        /// </summary>
        public CLS_HistoricalConfiguration_Info ConvertHistoricsConfigurationToWSObject(SATProcessCore.EntityObjects.Configuration.Historics.CLS_HistoricsConfiguration_Info historicConfiguration)
        {
            try
            {
                var historicalProjectsDetail = new List<CLS_HistoricalConfigurationDetail_Info>();
                // One detail entry is built per historic project, in the same order.
                foreach (var historicProject in historicConfiguration.HistoricProjects)
                {
                    var detailWS = new CLS_HistoricalConfigurationDetail_Info
                    {
                        ProjectID = historicProject.ID,
                        ProjectCode = historicProject.Code,
                        ProjectName = historicProject.Name,
                        Process = historicProject.Process,
                        StartYear = historicProject.StartYear,
                        StartMonth = historicProject.StartMonth,
                        UntilActualDate = historicProject.UntilActualDate,
                        EndYear = historicProject.EndYear,
                        EndMonth = historicProject.EndMonth,
                        ImportIncidents = historicProject.ImportIncidents
                    };

                    historicalProjectsDetail.Add(detailWS);
                }

                // CentralProjectID and CentralProjectCode both come from CONFIG.ProjectCode; the
                // ID is parsed with Convert.ToInt32, which turns a null code into 0. Only the
                // first entry of DaysOfMonth is sent as ExecutionDay, and ExecutionType is cast by
                // numeric value to the service's ExecutionType.
                var res = new CLS_HistoricalConfiguration_Info
                {
                    License = CONFIG.LicenseSerial,
                    CentralProjectID = Convert.ToInt32(CONFIG.ProjectCode),
                    CentralProjectCode = CONFIG.ProjectCode,
                    CentralProjectName = CONFIG.ProjectName,
                    Active = historicConfiguration.Active,
                    ExecutionType = (ExecutionType)(historicConfiguration.ExecutionType),
                    ExecutionDay = historicConfiguration.DaysOfMonth[0],
                    ExecutionTime = historicConfiguration.ExecutionTime,
                    IsDefaultConfiguration = historicConfiguration.IsDefaultConfiguration,
                    ExecutedCorrectly = historicConfiguration.ExecutedCorrectly,
                    LastExecution = historicConfiguration.LastExecution,
                    Email = historicConfiguration.Email,
                    Projects = historicalProjectsDetail.ToArray()
                };

                return res;
            }
            catch (Exception ex)
            {
                Funciones.Log("ConvertHistoricsConfigurationToWSObject: " + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Retries only on exceptions, so a null reply from the service counts as a success and
        /// ends the loop at once. res is assigned only when a call returns, so after ten failed
        /// attempts the method returns null.
        /// </summary>
        public CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicense(string licence)
        {
            try
            {
                CLS_HistoricalConfiguration_Info res = null;

                var ws_factory = new CLS_CustomChannelFactory<ISATProcessService>();

                var my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                int retries = 10;

                while (retries > 0)
                {
                    SATProcessServiceClient ws_client = null;
                    try
                    {
                        ws_client = new SATProcessServiceClient(my_binding, ws_factory.Endpoint.Address);
                        ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                        ws_client.ClientCredentials.UserName.Password = Credentials.Password;
                        res = ws_client.GetHistoricalConfigurationByLicense(licence);

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }

                return res;
            }
            catch (Exception ex)
            {
                Funciones.Log("GetHistoricalConfigurationByLicense: " + ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Uses the same scheme as GetHistoricalConfigurationByLicense, with the project id sent
        /// along with the license. A null result means either that no configuration was returned or
        /// that all ten attempts failed.
        /// </summary>
        public SATProcessCore.SATProcessWS.CLS_HistoricalConfiguration_Info GetHistoricalConfigurationByLicenseAndProjectID(string licence, int projectID)
        {
            try
            {
                SATProcessCore.SATProcessWS.CLS_HistoricalConfiguration_Info res = null;

                var ws_factory = new CLS_CustomChannelFactory<ISATProcessService>();

                var my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;
                my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
                my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

                int retries = 10;

                while (retries > 0)
                {
                    SATProcessServiceClient ws_client = null;
                    try
                    {
                        ws_client = new SATProcessServiceClient(my_binding, ws_factory.Endpoint.Address);
                        ws_client.ClientCredentials.UserName.UserName = Credentials.Username;
                        ws_client.ClientCredentials.UserName.Password = Credentials.Password;
                        res = ws_client.GetHistoricalConfigurationByLicenseAndProjectID(licence, projectID);

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }

                return res;
            }
            catch (Exception ex)
            {
                Funciones.Log("GetHistoricalConfigurationByLicenseAndProjectID: " + ex.Message);
                return null;
            }
        }

        #region WS Projects
        /// <summary>
        /// GetClient is called before the inner try, so an error while building the client leaves
        /// the loop. The outer catch then logs it and returns null without a retry. A null reply
        /// ends the loop like any other success.
        /// </summary>
        public CLS_ProjectConfiguration_Info GetProject(int projectId)
        {
            try
            {
                CLS_ProjectConfiguration_Info projectConfig = null;

                int retries = 10;

                while (retries > 0)
                {
                    var ws_client = GetClient();
                    try
                    {
                        projectConfig = ws_client.GetProject(projectId);

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }

                return projectConfig;
            }
            catch (Exception ex)
            {
                Funciones.Log("GetProject: " + ex.Message);
                return null;
            }
        }
        public List<CLS_ProjectConfiguration_Info> GetProjects(int centralProjectId, bool onlyMonitored)
        {
            try
            {
                List<CLS_ProjectConfiguration_Info> projects = null;

                int retries = 10;

                while (retries > 0)
                {
                    var ws_client = GetClient();
                    try
                    {
                        // The service's array is turned into a List. A null reply stays null
                        // through the ?. operator instead of becoming an empty list.
                        projects = ws_client.GetProjects(centralProjectId, onlyMonitored)?.ToList();

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }

                return projects;
            }
            catch (Exception ex)
            {
                Funciones.Log("GetProjects: " + ex.Message);
                return null;
            }
        }

        public int SaveProject(CLS_ProjectConfiguration_Info projectConfig)
        {
            // Declared outside the try so the method can still return it after the outer catch.
            // After ten failures it holds the last id returned, which is 0 or less, or 0 if every
            // call threw.
            var registerID = 0;
            try
            {
                

                int retries = 10;

                while (retries > 0)
                {
                    var ws_client = GetClient();
                    try
                    {
                        registerID = ws_client.SaveProject(projectConfig);
                        if (registerID <= 0)
                        {
                            throw new Exception("Error al intentar guardar registro");
                        }

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("SaveProject: " + ex.Message);
            }

            return registerID;
        }

        /// <summary>
        /// Returns the service's answer, so false means either that the service replied false or
        /// that all ten attempts threw. Only errors raised outside the loop, such as from
        /// GetClient, are logged.
        /// </summary>
        public bool ChangeProjectMonitoringStatus(int projectId, bool status)
        {
            try
            {
                var res = false;

                int retries = 10;

                while (retries > 0)
                {
                    var ws_client = GetClient();
                    try
                    {
                        res = ws_client.ChangeProjectMonitoringStatus(projectId, status);

                        break;
                    }
                    catch (Exception ex)
                    {
                        retries--;

                        if (retries > 0)
                        {
                            Thread.Sleep(5000);
                        }
                    }
                    finally
                    {
                        CloseClient(ws_client);
                    }
                }

                return res;
            }
            catch (Exception ex)
            {
                Funciones.Log("ChangeProjectMonitoringStatus: " + ex.Message);
                return false;
            }
        }
        #endregion

        #region Util
        /// <summary>
        /// Closes an opened client and aborts a faulted one, whose Close would throw.
        /// </summary>
        private static void CloseClient(SATProcessServiceClient ws_client)
        {
            // A client in any other state, such as Created when it never opened, is left as it is.
            if (ws_client != null && ws_client.State == CommunicationState.Opened)
                ws_client.Close();
            else if (ws_client != null && ws_client.State == CommunicationState.Faulted)
                ws_client.Abort();
        }

        /// <summary>
        /// Builds a client configured the same way as the inline code in the other methods. The
        /// caller owns the client and passes it to CloseClient. The binding comes from a new
        /// factory on every call, so clients made here never share a binding.
        /// </summary>
        private SATProcessServiceClient GetClient()
        {
            var ws_factory = new CLS_CustomChannelFactory<ISATProcessService>();

            var my_binding = ws_factory.Endpoint.Binding as WSHttpBinding;

            my_binding.SendTimeout = TimeSpan.Parse("00:30:00");
            my_binding.CloseTimeout = TimeSpan.Parse("00:10:00");
            my_binding.OpenTimeout = TimeSpan.Parse("00:01:00");
            my_binding.MaxReceivedMessageSize = 5242880; //5 MiB

            // The nested initializer sets the name and password on the client's existing
            // ClientCredentials.UserName object rather than replacing that object.
            var ws_client = new SATProcessServiceClient(my_binding, ws_factory.Endpoint.Address)
            {
                ClientCredentials =
                {
                    UserName =
                    {
                        UserName = Credentials.Username,
                        Password = Credentials.Password
                    }
                }
            };

            return ws_client;
        }
        #endregion

        /// <summary>
        /// Plain holder for the username and password that are copied into every client. The
        /// Credentials property uses this class, not the WCF ClientCredentials type.
        /// </summary>
        public class ClientCredentials
        {
            public string Username { get; set; }
            public string Password { get; set; }
        }
    }
}
