/*
 * Declares a single parameterless login call that returns an ICredentialWS.
 */
namespace SATProcessCore.Infraestructure.WebServices.Consumer
{
    public interface IAuthWS
    {
        ICredentialWS login();
    }
}
