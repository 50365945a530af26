/*
 * Fetches a default email record by alias from a WCF SOAP service. Each call builds a channel
 * factory only to read its configured endpoint binding and address, raises the binding's timeouts
 * and message size limit, then creates a generated client that sends the username and password
 * stored at construction. The client is closed or aborted in a finally block after the call.
 */
using System;
using SATProcessCore.SATProcessWS;

namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_DefaultEmailsService
    {
        public class ClientCredentials
        {
            public string Username { get; set; }
            public string Password { get; set; }

            public ClientCredentials() { }
        }

        /// <summary>
        /// The private setter keeps the object reference fixed, but Username and Password can still
        /// be changed after construction.
        /// </summary>
        public ClientCredentials Credentials { get; private set; } = new ClientCredentials();

        public CLS_DefaultEmailsService(string username, string password)
        {
            this.Credentials.Username = username;
            this.Credentials.Password = password;
        }

        public CLS_DefaultEmails_Info GetDefaultEmailByAlias(string alias)
        {
            try
            {
                CLS_DefaultEmails_Info item_resultado = null;

                var factory = new LORVAVEX.EVRERA.BusinessLayer.CLS_CustomChannelFactory<ISATProcessService>();

                // The endpoint must be configured with a WSHttpBinding; with any other binding the
                // cast yields null and the next line throws, which the outer catch then wraps.
                var binding = factory.Endpoint.Binding as System.ServiceModel.WSHttpBinding;
                binding.SendTimeout = TimeSpan.Parse("00:30:00");
                binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                // 5,242,880 bytes is 5 MiB; larger responses fail the call.
                binding.MaxReceivedMessageSize = 5242880;

                var client = new SATProcessServiceClient(binding, factory.Endpoint.Address);

                client.ClientCredentials.UserName.UserName = this.Credentials.Username;
                client.ClientCredentials.UserName.Password = this.Credentials.Password;

                try
                {
                    //Llamar método del WS
                    item_resultado = client.GetDefaultEmailByAlias(alias);
                }
                finally
                {
                    // Close is called only while the channel is open; otherwise the channel is
                    // aborted.
                    if (client.State == System.ServiceModel.CommunicationState.Opened)
                        client.Close();
                    else
                        client.Abort();
                }

                return item_resultado;
            }
            catch (Exception ex)
            {
                // Every failure, including timeouts and faults from the service, reaches the
                // caller as a plain Exception carrying only the prefixed message, with no inner
                // exception attached.
                throw new Exception($"GetDefaultEmailByAlias: {ex.Message}");
            }
        }
    }
}
