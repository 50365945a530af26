/*
 * Builds WCF clients for the SAT process service. Credentials come from the IAuthWS once, in the
 * constructor, and are reused for every client. Each client() call makes a new channel factory,
 * adjusts the timeouts and message size on its WSHttpBinding, and returns a new client that
 * carries the username and password. Failures are logged and rethrown as AuthWSError or
 * ConnectionWSError.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using LORVAVEX.EVRERA.BusinessLayer;
using SATProcessCore.Exceptions;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Shared.Errors;
using SATProcessCore.SATProcessWS;

namespace SATProcessCore.Infraestructure.WebServices.Consumer
{
    public class ConsumerSATProcessWS : IConsumer<SATProcessServiceClient>
    {
        private ICredentialWS credentials;

        public ConsumerSATProcessWS(IAuthWS auth)
        {
            credentials = auth.login();
        }

        public SATProcessServiceClient client()
        {
            try
            {
                var customFactory = new CLS_CustomChannelFactory<ISATProcessService>();
                WSHttpBinding binding = customFactory.Endpoint.Binding as WSHttpBinding;
                // A send may take up to 30 minutes, a close up to 10 and an open up to 1.
                binding.SendTimeout = TimeSpan.Parse("00:30:00");
                binding.CloseTimeout = TimeSpan.Parse("00:10:00");
                binding.OpenTimeout = TimeSpan.Parse("00:01:00");
                // 5 * 1024 * 1024 allows replies of up to 5,242,880 bytes.
                binding.MaxReceivedMessageSize = 5 * 1024 * 1024;

                return new SATProcessServiceClient(binding, customFactory.Endpoint.Address)
                {
                    ClientCredentials =
                    {
                        UserName =
                        {
                            UserName = credentials.Username,
                            Password = credentials.Password
                        }
                    }
                };
            }
            catch (AuthWSError errAuth)
            {
                HandlerError.Message(errAuth, "Ocurrió de autenticacion");
                throw new AuthWSError();
            }
            catch (Exception exception)
            {
                HandlerError.Message(exception, "Ocurrió un error al conectarse con el cliente de WS");
                // The inner message is uppercased and trimmed, so "Credenciales no válidas. " also
                // matches and yields a ConnectionWSError carrying that text.
                if(exception.InnerException != null && exception.InnerException.Message.ToUpper().Trim() == "CREDENCIALES NO VÁLIDAS.")
                {
                    throw new ConnectionWSError("CREDENCIALES NO VÁLIDAS.");
                }
                throw new ConnectionWSError();
            }
        }
    }
}
