using System;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.SATProcessWS;
using System.ServiceModel;
using LORVAVEX.EVRERA.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    ///   Clase cliente Proxy del servicio web de SATProcess
    /// </summary>
    public class CLS_SATProcessWS
    {
        /// <summary>
        /// Credenciales del cliente
        /// </summary>
        public ClientCredentials Credentials { get; set; } = new ClientCredentials();

        /// <summary>
        /// Instancia un nuevo cliente del servicio web
        /// </summary>
        /// <param name="username">Nombre de de usuario</param>
        /// <param name="password">Contraseña de usuario</param>
        public CLS_SATProcessWS(string username, string password)
        {
            // These credentials are copied into every client that GetClient creates, so changing
            // them later affects only calls made afterwards.
            Credentials.Username = username;
            Credentials.Password = password;
        }

        /// <summary>
        /// Obtiene los campos de un proyecto existente
        /// </summary>
        /// <param name="projectId">Identificador del proyecto</param>
        /// <returns></returns>
        public CLS_ProjectConfiguration_Info GetProject(int projectId)
        {
            // Makes up to 10 attempts with a 5 second pause between failures. Ten straight
            // failures take about 45 seconds of sleep plus the call time, then return null. The
            // outer catch also maps any other error to null, so callers only ever see null and
            // never an exception.
            try
            {
                CLS_ProjectConfiguration_Info Configuration = null;
                int Attempts = 10;

                while (Attempts > 0)
                {
                    SATProcessServiceClient Client = GetClient();
                    try
                    {
                        Configuration = Client.GetProject(projectId);
                        break;
                    }
                    catch
                    {
                        Attempts--;
                        // There is no pause after the last failed attempt, so the method returns
                        // at once.
                        if (Attempts > 0) System.Threading.Thread.Sleep(5000);
                    }
                    finally
                    {
                        // A new client is built on every attempt. It is closed here only when it
                        // is in the Opened state, and one left in any other state is aborted.
                        if (Client != null && Client.State == CommunicationState.Opened) Client.Close();
                        else if (Client != null) Client.Abort();
                    }
                }

                return Configuration;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Metodo auxiliar de instancia del cliente
        /// </summary>
        /// <returns></returns>
        private SATProcessServiceClient GetClient()
        {
            // The binding is assumed to be a WSHttpBinding. Any other type makes the cast yield
            // null, and the next line then throws, which GetProject turns into a failed attempt.
            CLS_CustomChannelFactory<ISATProcessService> Factory = new CLS_CustomChannelFactory<ISATProcessService>();

            WSHttpBinding Binding = Factory.Endpoint.Binding as WSHttpBinding;
            // The send timeout of 30 minutes bounds each attempt, so the worst-case total is far
            // longer than the sleeps alone.
            Binding.SendTimeout = TimeSpan.Parse("00:30:00");
            Binding.CloseTimeout = TimeSpan.Parse("00:10:00");
            Binding.OpenTimeout = TimeSpan.Parse("00:01:00");
            // Responses are capped at 5 MB, which is 5 × 1024 × 1024 = 5242880 bytes. A larger
            // project configuration fails, and each of the ten attempts fails the same way.
            Binding.MaxReceivedMessageSize = 5242880;

            SATProcessServiceClient Client = new SATProcessServiceClient(Binding, Factory.Endpoint.Address);
            Client.ClientCredentials.UserName.UserName = Credentials.Username;
            Client.ClientCredentials.UserName.Password = Credentials.Password;

            return Client;
        }

        /// <summary>
        /// Clase auxiliar de credenciales del cliente
        /// </summary>
        public class ClientCredentials
        {
            /// <summary>
            /// Nombre de ususario
            /// </summary>
            public string Username { get; set; }
            /// <summary>
            /// Contraseña del usuario
            /// </summary>
            public string Password { get; set; }
        }
    }
}
