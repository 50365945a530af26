/*
 * Reads the automatic download parameters from the SAT process web service and copies them into a
 * local AutomaticDownloadParamsInfo. The constructor wires an AuthWS into a ConsumerSATProcessWS,
 * so credentials are read once per repository. Each findOne call then asks the consumer for a
 * fresh client, makes one service call, and closes or aborts that client in finally.
 */
using System;
using System.ServiceModel;
using SATProcessCore.EntityObjects.AutomaticDownloadParams;
using SATProcessCore.Infraestructure.WebServices.Consumer;
using SATProcessCore.Shared.Errors;
using SATProcessCore.SATProcessWS;

namespace SATProcessCore.Infraestructure.Repositories
{
    public class AutomaticDownloadParamsWSRepository
    {
        private IAuthWS auth;
        private IConsumer<SATProcessServiceClient> consumerWS;
        private SATProcessServiceClient client;

        public AutomaticDownloadParamsWSRepository()
        {
            auth = new AuthWS();
            // Credentials are read at this point, so a login failure surfaces when the repository
            // is constructed.
            consumerWS = new ConsumerSATProcessWS(auth);
        }

        public IAutomaticDownloadParamsInfo findOne()
        {
            try
            {
                client = consumerWS.client();

                CLS_AutomaticDownloadParameters_Info Info = client.findAutomaticDownloadParameters();

                if (Info != null)
                {
                    return new AutomaticDownloadParamsInfo{Id = Info.Id, LimiteCfdi = Info.LimiteCfdi, LimiteSolicitud = Info.LimiteSolicitud, TotalDivisiones = Info.TotalDivisiones };
                }
                
                // A null reply from the service is passed on to the caller as null.
                return null;
            }
            catch (Exception err)
            {
                HandlerError.Message(err, "AutomaticDownloadParamsRepository -> findOne");
                throw;
            }
            finally
            {
                // Only an opened channel is closed here. A faulted channel is aborted.
                if (client != null && client.State == CommunicationState.Opened)
                {
                    client.Close();
                }
                else if (client != null && client.State == CommunicationState.Faulted)
                {
                    client.Abort();
                }
            }
        }
    }
}
